Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace N3WebService
    
    ''' <summary>
    ''' The binding namespace must match the service's. The request and response namespaces on every
    ''' operation below repeat the same value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.3761.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="IMKeyDeliveryServiceSoap", [Namespace]:="https://keydelivery.example/IMKeyDelivery/Service.asmx")>  _
    Public Class IMKeyDeliveryService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each of these eight fields holds the completion delegate for one operation and points at
        ''' that operation's private On...OperationCompleted method. The asynchronous overloads pass
        ''' it to InvokeAsync as the callback.
        ''' </summary>
        Private ReturnGPGPrivateKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReturnPassphraseOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReturnSFTPIPOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReturnGUIDOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReturnSFTPPrivateKeyOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' The two reporting operations return the same type, but each one has its own callback
        ''' field. Each callback therefore raises only its own event.
        ''' </summary>
        Private ReportPatchResultOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReportInstallResultOperationCompleted As System.Threading.SendOrPostCallback
        
        Private IMReturnDataTableOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' This flag is false only when the constructor found a local endpoint and nothing has
        ''' assigned UseDefaultCredentials since then. Only the constructor and the shadowed
        ''' UseDefaultCredentials setter write it, and only the Url setter reads it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        ''' <summary>
        ''' The endpoint comes from application settings. Every instance starts on the configured
        ''' address until Url is changed.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Me.Url binds to the shadowed property declared below, so even this first assignment
            ' passes through its credential check. For a configured address with host localhost
            ' and port 8080, the setter sees an empty old URL and changes nothing, and the check
            ' below then takes the local branch.
            Me.Url = My.MySettings.Default.Evmeria_ReportVersions_N3WebService_IMKeyDeliveryService
            ' This check runs after Url is assigned because it inspects the new endpoint. During
            ' that assignment the base URL is still empty, so the setter leaves credentials alone.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                ' Going through the shadowed property marks the credentials as explicit, so the
                ' next line must come after it. That line resets the flag to mark them as chosen
                ' automatically, which keeps them open to a later Url change.
                Me.UseDefaultCredentials = true
                ' Trace: after construction on localhost port 8080, default credentials are on and
                ' this flag is false. Setting Url to a remote host on port 443 then meets all
                ' three conditions in the setter and turns default credentials off again.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local endpoint counts as explicitly configured. Moving to another URL
                ' later never touches UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows is not an override. Code that holds this client as a SoapHttpClientProtocol
        ''' reaches the base Url directly and skips the credential handling in this setter.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                ' The endpoint is stored only in the base property, because this class declares no
                ' field of its own for it.
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are switched off only when all of these hold: the client
                ' moves from a local endpoint to a non-local one, and nobody set
                ' UseDefaultCredentials themselves. The Windows credentials enabled for localhost
                ' then do not carry over to a remote host.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' The base property is written directly rather than through the shadowed one.
                    ' This keeps the explicit flag false, so the automatic change is not counted
                    ' as a caller's choice.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The credential decision above has to read the old base URL, so the new value is
                ' stored last.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Like Url, this property shadows the base one instead of overriding it. An assignment
        ''' made through a base-typed reference leaves the explicit flag untouched, so the Url
        ''' setter can still reset the credentials afterwards.
        ''' </summary>
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even of the current value, records that the caller chose the
                ' credentials. From then on Url changes never override them.
                MyBase.UseDefaultCredentials = value
                ' After construction nothing sets this flag back to false. One assignment here
                ' fixes the credential choice for the rest of the instance's life.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Each of the eight events is raised only by its operation's private completion method.
        ''' That method runs only for calls started through the matching Async overload, so
        ''' synchronous calls never raise these events.
        ''' </summary>
        Public Event ReturnGPGPrivateKeyCompleted As ReturnGPGPrivateKeyCompletedEventHandler
        
        Public Event ReturnPassphraseCompleted As ReturnPassphraseCompletedEventHandler
        
        Public Event ReturnSFTPIPCompleted As ReturnSFTPIPCompletedEventHandler
        
        Public Event ReturnGUIDCompleted As ReturnGUIDCompletedEventHandler
        
        Public Event ReturnSFTPPrivateKeyCompleted As ReturnSFTPPrivateKeyCompletedEventHandler
        
        Public Event ReportPatchResultCompleted As ReportPatchResultCompletedEventHandler
        
        Public Event ReportInstallResultCompleted As ReportInstallResultCompletedEventHandler
        
        Public Event IMReturnDataTableCompleted As IMReturnDataTableCompletedEventHandler
        
        ''' <summary>
        ''' Each operation relies on this SOAP action and these namespaces matching the server,
        ''' using literal wrapped parameters. A mismatch surfaces as a SOAP fault or an empty
        ''' result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/ReturnGPGPrivateKey",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnGPGPrivateKey(ByVal practicecode As String) As String
            ' Invoke finds the operation by this name on this class. Renaming the method without
            ' renaming the string breaks the call. Server faults arrive here as a SoapException.
            Dim results() As Object = Me.Invoke("ReturnGPGPrivateKey", New Object() {practicecode})
            ' Element 0 of the results array holds the operation's return value. A missing value
            ' comes back as Nothing, not an empty string.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload passes Nothing as userState. Handlers then get Nothing back in UserState
        ''' and cannot use it to tell overlapping calls of this operation apart.
        ''' </summary>
        Public Overloads Sub ReturnGPGPrivateKeyAsync(ByVal practicecode As String)
            Me.ReturnGPGPrivateKeyAsync(practicecode, Nothing)
        End Sub
        
        Public Overloads Sub ReturnGPGPrivateKeyAsync(ByVal practicecode As String, ByVal userState As Object)
            ' The completion delegate is created on the first asynchronous call and reused by
            ' every later call of this operation.
            If (Me.ReturnGPGPrivateKeyOperationCompleted Is Nothing) Then
                Me.ReturnGPGPrivateKeyOperationCompleted = AddressOf Me.OnReturnGPGPrivateKeyOperationCompleted
            End If
            ' userState identifies this call to CancelAsync and comes back in the completed event.
            ' Concurrent calls need distinct states.
            Me.InvokeAsync("ReturnGPGPrivateKey", New Object() {practicecode}, Me.ReturnGPGPrivateKeyOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class calls this method with the InvokeCompletedEventArgs it built for the
        ''' finished call, and the cast below depends on that argument type.
        ''' </summary>
        Private Sub OnReturnGPGPrivateKeyOperationCompleted(ByVal arg As Object)
            ' With no subscriber the result is dropped, including any error, so a failed
            ' asynchronous call goes unnoticed.
            If (Not (Me.ReturnGPGPrivateKeyCompletedEvent) Is Nothing) Then
                ' Results, Error, Cancelled and UserState pass through unchanged. The typed event
                ' args decide, when Result is read, whether it may be returned.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The callback is posted through a SendOrPostCallback. Under a Windows Forms
                ' synchronization context, subscribers run on the thread that started the call.
                RaiseEvent ReturnGPGPrivateKeyCompleted(Me, New ReturnGPGPrivateKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The SOAP action is the service namespace followed by the operation name. If the server
        ''' renames the operation, this attribute, the method name and the name string given to
        ''' Invoke all have to change together.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/ReturnPassphrase",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnPassphrase(ByVal practicecode As String) As String
            ' Only the practice code is sent. The five lookup operations, from the GPG key through
            ' the SFTP private key, all share this single-argument request shape.
            Dim results() As Object = Me.Invoke("ReturnPassphrase", New Object() {practicecode})
            ' The passphrase reaches the caller as plain text in a String, and nothing here trims,
            ' checks or decodes it.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards to the two-argument overload with a Nothing state, so the setup
        ''' for every asynchronous passphrase call happens in one place.
        ''' </summary>
        Public Overloads Sub ReturnPassphraseAsync(ByVal practicecode As String)
            Me.ReturnPassphraseAsync(practicecode, Nothing)
        End Sub
        
        Public Overloads Sub ReturnPassphraseAsync(ByVal practicecode As String, ByVal userState As Object)
            ' The test and the assignment are not locked, so two threads that start the first call
            ' together may each create a delegate. Both delegates target the same method, so
            ' either one gives the same behaviour.
            If (Me.ReturnPassphraseOperationCompleted Is Nothing) Then
                Me.ReturnPassphraseOperationCompleted = AddressOf Me.OnReturnPassphraseOperationCompleted
            End If
            ' InvokeAsync returns at once, and the outcome arrives only through
            ' ReturnPassphraseCompleted. Code that needs the passphrase must subscribe before it
            ' makes this call.
            Me.InvokeAsync("ReturnPassphrase", New Object() {practicecode}, Me.ReturnPassphraseOperationCompleted, userState)
        End Sub
        
        Private Sub OnReturnPassphraseOperationCompleted(ByVal arg As Object)
            ' ReturnPassphraseCompletedEvent is the backing field that Visual Basic declares for
            ' the event, and it is Nothing while no handler is attached.
            If (Not (Me.ReturnPassphraseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReturnPassphraseCompleted(Me, New ReturnPassphraseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/ReturnSFTPIP",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnSFTPIP(ByVal practicecode As String) As String
            ' The SFTP address comes back as text, and nothing here parses or checks it as a host
            ' name or IP address.
            Dim results() As Object = Me.Invoke("ReturnSFTPIP", New Object() {practicecode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ReturnSFTPIPAsync(ByVal practicecode As String)
            Me.ReturnSFTPIPAsync(practicecode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Leaving out userState yields a call that the completed event cannot single out by state.
        ''' Pass a distinct object when several SFTP lookups may overlap.
        ''' </summary>
        Public Overloads Sub ReturnSFTPIPAsync(ByVal practicecode As String, ByVal userState As Object)
            If (Me.ReturnSFTPIPOperationCompleted Is Nothing) Then
                Me.ReturnSFTPIPOperationCompleted = AddressOf Me.OnReturnSFTPIPOperationCompleted
            End If
            ' The base class finds the request format by reading the method of this class that has
            ' the given name. This string must therefore name ReturnSFTPIP exactly, which carries
            ' the SoapDocumentMethod attribute.
            Me.InvokeAsync("ReturnSFTPIP", New Object() {practicecode}, Me.ReturnSFTPIPOperationCompleted, userState)
        End Sub
        
        Private Sub OnReturnSFTPIPOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReturnSFTPIPCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' sender is this client instance, so one handler can serve several clients and use
                ' sender to tell them apart.
                RaiseEvent ReturnSFTPIPCompleted(Me, New ReturnSFTPIPCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/ReturnGUID",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnGUID(ByVal practicecode As String) As String
            ' The GUID is returned as a String and is never converted to System.Guid, so a badly
            ' formed value reaches callers unchanged.
            Dim results() As Object = Me.Invoke("ReturnGUID", New Object() {practicecode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ReturnGUIDAsync(ByVal practicecode As String)
            Me.ReturnGUIDAsync(practicecode, Nothing)
        End Sub
        
        ''' <summary>
        ''' The state object is kept with the pending call until it completes. Reusing the same
        ''' object while an earlier ReturnGUID call is still running mixes up which completion
        ''' belongs to which call.
        ''' </summary>
        Public Overloads Sub ReturnGUIDAsync(ByVal practicecode As String, ByVal userState As Object)
            If (Me.ReturnGUIDOperationCompleted Is Nothing) Then
                Me.ReturnGUIDOperationCompleted = AddressOf Me.OnReturnGUIDOperationCompleted
            End If
            Me.InvokeAsync("ReturnGUID", New Object() {practicecode}, Me.ReturnGUIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnReturnGUIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReturnGUIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A handler that reads e.Result while e.Error is set gets an exception, so
                ' handlers should check Error and Cancelled first.
                RaiseEvent ReturnGUIDCompleted(Me, New ReturnGUIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/ReturnSFTPPrivateKey",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReturnSFTPPrivateKey(ByVal practicecode As String) As String
            ' As with the GPG key, the whole SFTP private key comes back in a single string
            ' element of the response.
            Dim results() As Object = Me.Invoke("ReturnSFTPPrivateKey", New Object() {practicecode})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub ReturnSFTPPrivateKeyAsync(ByVal practicecode As String)
            Me.ReturnSFTPPrivateKeyAsync(practicecode, Nothing)
        End Sub
        
        ''' <summary>
        ''' Apart from the operation name and its own callback field, the setup matches every other
        ''' Async overload in this class.
        ''' </summary>
        Public Overloads Sub ReturnSFTPPrivateKeyAsync(ByVal practicecode As String, ByVal userState As Object)
            If (Me.ReturnSFTPPrivateKeyOperationCompleted Is Nothing) Then
                Me.ReturnSFTPPrivateKeyOperationCompleted = AddressOf Me.OnReturnSFTPPrivateKeyOperationCompleted
            End If
            Me.InvokeAsync("ReturnSFTPPrivateKey", New Object() {practicecode}, Me.ReturnSFTPPrivateKeyOperationCompleted, userState)
        End Sub
        
        Private Sub OnReturnSFTPPrivateKeyOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReturnSFTPPrivateKeyCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This raises only ReturnSFTPPrivateKeyCompleted, so a handler attached to another
                ' operation's event never receives this result.
                RaiseEvent ReturnSFTPPrivateKeyCompleted(Me, New ReturnSFTPPrivateKeyCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/ReportPatchResult",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReportPatchResult(ByVal practicecode As String, ByVal patchversion As String, ByVal successflag As Boolean) As String
            ' The array order must match the parameter order of the service operation: site code,
            ' patch version, then success flag.
            Dim results() As Object = Me.Invoke("ReportPatchResult", New Object() {practicecode, patchversion, successflag})
            ' The returned string is whatever the server writes into its response, and this client
            ' attaches no meaning to it.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' successflag is serialized as an XML boolean, so the server receives the text true or
        ''' false.
        ''' </summary>
        Public Overloads Sub ReportPatchResultAsync(ByVal practicecode As String, ByVal patchversion As String, ByVal successflag As Boolean)
            Me.ReportPatchResultAsync(practicecode, patchversion, successflag, Nothing)
        End Sub
        
        Public Overloads Sub ReportPatchResultAsync(ByVal practicecode As String, ByVal patchversion As String, ByVal successflag As Boolean, ByVal userState As Object)
            If (Me.ReportPatchResultOperationCompleted Is Nothing) Then
                Me.ReportPatchResultOperationCompleted = AddressOf Me.OnReportPatchResultOperationCompleted
            End If
            ' The argument array here has to list the values in the same order as the synchronous
            ' call, because both forms feed the same operation.
            Me.InvokeAsync("ReportPatchResult", New Object() {practicecode, patchversion, successflag}, Me.ReportPatchResultOperationCompleted, userState)
        End Sub
        
        Private Sub OnReportPatchResultOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReportPatchResultCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only this operation's event args are built here, and they carry the server's
                ' string reply for the patch report.
                RaiseEvent ReportPatchResultCompleted(Me, New ReportPatchResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/ReportInstallResult",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReportInstallResult(ByVal NatCode As String, ByVal ClinSysID As Integer, ByVal InstallerVersion As String, ByVal InstallSuccess As Boolean, ByVal InstallMessage As String) As String
            ' The order is fixed by the service: code, system id, installer version, success flag,
            ' message.
            Dim results() As Object = Me.Invoke("ReportInstallResult", New Object() {NatCode, ClinSysID, InstallerVersion, InstallSuccess, InstallMessage})
            ' ClinSysID is declared as Integer, so it is sent as a 32-bit integer element next to
            ' the string and boolean values.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' The five-argument form passes a Nothing state, which gives up the chance to match this
        ''' report to its completion by state.
        ''' </summary>
        Public Overloads Sub ReportInstallResultAsync(ByVal NatCode As String, ByVal ClinSysID As Integer, ByVal InstallerVersion As String, ByVal InstallSuccess As Boolean, ByVal InstallMessage As String)
            Me.ReportInstallResultAsync(NatCode, ClinSysID, InstallerVersion, InstallSuccess, InstallMessage, Nothing)
        End Sub
        
        Public Overloads Sub ReportInstallResultAsync(ByVal NatCode As String, ByVal ClinSysID As Integer, ByVal InstallerVersion As String, ByVal InstallSuccess As Boolean, ByVal InstallMessage As String, ByVal userState As Object)
            If (Me.ReportInstallResultOperationCompleted Is Nothing) Then
                Me.ReportInstallResultOperationCompleted = AddressOf Me.OnReportInstallResultOperationCompleted
            End If
            ' NatCode takes the first slot, where the other operations send practicecode, and the
            ' remaining four values follow in the server's parameter order.
            Me.InvokeAsync("ReportInstallResult", New Object() {NatCode, ClinSysID, InstallerVersion, InstallSuccess, InstallMessage}, Me.ReportInstallResultOperationCompleted, userState)
        End Sub
        
        Private Sub OnReportInstallResultOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReportInstallResultCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The install report's reply reaches subscribers only through
                ' ReportInstallResultCompleted. The sender is this client, and the state is the
                ' one given to the Async call.
                RaiseEvent ReportInstallResultCompleted(Me, New ReportInstallResultCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("https://keydelivery.example/IMKeyDelivery/Service.asmx/IMReturnDataTable",  _
             RequestNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             ResponseNamespace:="https://keydelivery.example/IMKeyDelivery/Service.asmx",  _
             Use:=System.Web.Services.Description.SoapBindingUse.Literal,  _
             ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function IMReturnDataTable(ByVal dataTable As System.Data.DataTable, ByVal clearTable As Boolean) As String
            ' The DataTable is serialized as XML inside the request. A table without a TableName
            ' cannot be serialized and throws before anything is sent.
            Dim results() As Object = Me.Invoke("IMReturnDataTable", New Object() {dataTable, clearTable})
            ' The reply is a string and not a table, so only the table travels outward and no rows
            ' come back through this call.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' This overload forwards to the three-argument form with a Nothing state. The table is
        ''' sent as it stands when the request is serialized.
        ''' </summary>
        Public Overloads Sub IMReturnDataTableAsync(ByVal dataTable As System.Data.DataTable, ByVal clearTable As Boolean)
            Me.IMReturnDataTableAsync(dataTable, clearTable, Nothing)
        End Sub
        
        Public Overloads Sub IMReturnDataTableAsync(ByVal dataTable As System.Data.DataTable, ByVal clearTable As Boolean, ByVal userState As Object)
            ' A separate callback field is used here, so a DataTable upload never raises any of
            ' the string lookup events.
            If (Me.IMReturnDataTableOperationCompleted Is Nothing) Then
                Me.IMReturnDataTableOperationCompleted = AddressOf Me.OnIMReturnDataTableOperationCompleted
            End If
            ' clearTable is passed to the server unchanged. What it clears is decided server-side.
            Me.InvokeAsync("IMReturnDataTable", New Object() {dataTable, clearTable}, Me.IMReturnDataTableOperationCompleted, userState)
        End Sub
        
        Private Sub OnIMReturnDataTableOperationCompleted(ByVal arg As Object)
            If (Not (Me.IMReturnDataTableCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event args carry the server's string reply. The table sent with the request
                ' is not included in them.
                RaiseEvent IMReturnDataTableCompleted(Me, New IMReturnDataTableCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Cancels only the pending call started with the same userState. A call that has already
        ''' finished is unaffected.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' This method only forwards the state to the base class. If a completed event is
            ' raised for a cancelled call, its Cancelled value is true and reading Result throws.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' An endpoint counts as local only when its host is localhost and its port is 1024 or
        ''' above. The credential logic in the constructor and the Url setter depends on this test
        ''' and nothing else.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' A null or empty URL counts as not local, so the constructor and the Url setter can
            ' call this before any endpoint is assigned.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A value that is not an absolute URI throws here. A malformed configured URL
            ' therefore fails in the constructor or the Url setter, not at the first call.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            ' Any other host, or a localhost port below 1024, falls through to false. Such an
            ' endpoint is treated as remote.
            Return false
        End Function
    End Class
    
    ''' <summary>
    ''' The sender passed to handlers of this delegate is the client that started the call.
    ''' </summary>
    Public Delegate Sub ReturnGPGPrivateKeyCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnGPGPrivateKeyCompletedEventArgs)
    
    ''' <summary>
    ''' This class wraps the result array from one asynchronous GPG key call and exposes element 0
    ''' as a typed string. Error, Cancelled and UserState come from the base class.
    ''' </summary>
    Public Class ReturnGPGPrivateKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' This field holds the array that the completion callback passed in. Result reads only its
        ''' first element.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so instances are built by the completion methods of the
        ''' client class and not by callers outside the assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary throws a TargetInvocationException that wraps Error
                ' when the call failed, and an InvalidOperationException when it was cancelled.
                ' Result is returned only for a call that succeeded.
                Me.RaiseExceptionIfNecessary
                ' Element 0 is the operation's return value, the same slot the synchronous method
                ' reads.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    Public Delegate Sub ReturnPassphraseCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnPassphraseCompletedEventArgs)
    
    ''' <summary>
    ''' This class has the same layout as the GPG key args: one results array and one typed Result
    ''' property for the passphrase reply.
    ''' </summary>
    Public Class ReturnPassphraseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' For a failed or cancelled passphrase call this line throws, so the return below
                ' is reached only on success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    Public Delegate Sub ReturnSFTPIPCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnSFTPIPCompletedEventArgs)
    
    ''' <summary>
    ''' These event args carry the SFTP address reply. Reading Result follows the same success-only
    ''' rule as the other args classes.
    ''' </summary>
    Public Class ReturnSFTPIPCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' The string is returned exactly as the server sent it, and no address parsing
                ' happens here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    Public Delegate Sub ReturnGUIDCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnGUIDCompletedEventArgs)
    
    ''' <summary>
    ''' These event args carry the GUID reply as a string, under the same rule that errors and
    ''' cancellation are raised when Result is read.
    ''' </summary>
    Public Class ReturnGUIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Any error stored for the GUID call surfaces here and not when the event is
                ' raised, so a handler that never reads Result never sees it.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    Public Delegate Sub ReturnSFTPPrivateKeyCompletedEventHandler(ByVal sender As Object, ByVal e As ReturnSFTPPrivateKeyCompletedEventArgs)
    
    ''' <summary>
    ''' These event args carry the SFTP private key reply, with the same layout and the same access
    ''' rule as the other lookup args.
    ''' </summary>
    Public Class ReturnSFTPPrivateKeyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Reading Result on a failed SFTP key call throws here, so the key text is
                ' available only after a call that succeeded.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    Public Delegate Sub ReportPatchResultCompletedEventHandler(ByVal sender As Object, ByVal e As ReportPatchResultCompletedEventArgs)
    
    ''' <summary>
    ''' These event args carry the server's reply to a patch report. The reported values themselves
    ''' are not stored here.
    ''' </summary>
    Public Class ReportPatchResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' A handler can check Error and Cancelled first. This line throws only when one of
                ' them shows the call did not succeed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    Public Delegate Sub ReportInstallResultCompletedEventHandler(ByVal sender As Object, ByVal e As ReportInstallResultCompletedEventArgs)
    
    ''' <summary>
    ''' These event args carry the reply to an install report. Their layout matches every other args
    ''' class in this namespace.
    ''' </summary>
    Public Class ReportInstallResultCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Element 0 holds the install report's string reply, and there is no other element
                ' to read.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    Public Delegate Sub IMReturnDataTableCompletedEventHandler(ByVal sender As Object, ByVal e As IMReturnDataTableCompletedEventArgs)
    
    ''' <summary>
    ''' These event args carry the string reply to a DataTable upload. The table itself is not kept.
    ''' </summary>
    Public Class IMReturnDataTableCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' If the table could not be sent or the server faulted, the stored error is raised
                ' here and not when the event fires.
                Me.RaiseExceptionIfNecessary
                ' This element holds the server's string reply to the upload.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
End Namespace
