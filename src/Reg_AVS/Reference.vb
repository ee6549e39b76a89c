' Provides a SOAP client for two operations of the AVSSoap binding: ValSvc, which answers with a
' Boolean, and VerSvc, which answers with a String. Both take the same five strings in the same
' order. Each has a blocking form built on Invoke and an event-based form built on InvokeAsync. In
' the event-based form, a per-operation callback created on first use wraps the outcome in
' ValSvcCompletedEventArgs or VerSvcCompletedEventArgs and raises the matching event. Construction
' reads the endpoint from application settings and turns on default credentials for a localhost
' endpoint; the shadowed Url and UseDefaultCredentials properties share one flag so that choice is
' undone on a move to a non-local endpoint, unless a caller made it explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Reg_AVS

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AVSSoap", [Namespace]:="http://www.licensing-service.example/")>  _
    Public Class AVS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Cached delegate to OnValSvcOperationCompleted, created by the first ValSvcAsync call.
        ''' </summary>
        Private ValSvcOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' Cached delegate to OnVerSvcOperationCompleted, kept apart so VerSvc completions never
        ''' raise ValSvcCompleted.
        ''' </summary>
        Private VerSvcOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once a caller assigned UseDefaultCredentials or the starting endpoint was not
        ''' local; only while False may the Url setter clear default credentials.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' Goes through the shadowing setter while the flag still holds its default False.
            Me.Url = My.MySettings.Default.TranxTracker_v2_01_Reg_AVS_AVS
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Comes after the line above because its setter has just set the flag to True;
                ' resetting it keeps the automatic choice reversible.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint marks credentials as explicit, so later Url
                ' changes never alter them.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Credentials are cleared only when all three hold: the current URL is localhost
                ' on port 1024 or above, nobody set credentials explicitly, and the new URL is not
                ' local. Example: moving from localhost port 8080 to another host clears them;
                ' moving to localhost port 9000 does not.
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
                ' Any assignment freezes credentials against later Url changes, even when the
                ' value is unchanged.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event ValSvcCompleted As ValSvcCompletedEventHandler

        Public Event VerSvcCompleted As VerSvcCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.licensing-service.example/ValSvc", RequestNamespace:="http://www.licensing-service.example/", ResponseNamespace:="http://www.licensing-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValSvc(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String) As Boolean
            ' Blocks until the reply arrives; a SOAP fault is thrown as a SoapException instead of
            ' producing False.
            Dim results() As Object = Me.Invoke("ValSvc", New Object() {ei, ci, ti, li, pi})
            ' results(0) holds the single return value, unboxed to Boolean.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub ValSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String)
            ' The call carries Nothing as userState, so the handler also receives Nothing.
            Me.ValSvcAsync(ei, ci, ti, li, pi, Nothing)
        End Sub

        Public Overloads Sub ValSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String, ByVal userState As Object)
            ' Created once and reused, so repeated ValSvc calls share one callback.
            If (Me.ValSvcOperationCompleted Is Nothing) Then
                Me.ValSvcOperationCompleted = AddressOf Me.OnValSvcOperationCompleted
            End If
            ' Returns at once; the callback gets an InvokeCompletedEventArgs with results, error,
            ' cancelled flag and userState.
            Me.InvokeAsync("ValSvc", New Object() {ei, ci, ti, li, pi}, Me.ValSvcOperationCompleted, userState)
        End Sub

        Private Sub OnValSvcOperationCompleted(ByVal arg As Object)
            ' ValSvcCompletedEvent is the hidden field behind the event; with no subscriber, the
            ' outcome is discarded, errors included.
            If (Not (Me.ValSvcCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValSvcCompleted(Me, New ValSvcCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.licensing-service.example/VerSvc", RequestNamespace:="http://www.licensing-service.example/", ResponseNamespace:="http://www.licensing-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VerSvc(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String) As String
            ' Same five arguments in the same order as ValSvc, sent under the VerSvc action, but
            ' the reply is read as a String.
            Dim results() As Object = Me.Invoke("VerSvc", New Object() {ei, ci, ti, li, pi})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub VerSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String)
            Me.VerSvcAsync(ei, ci, ti, li, pi, Nothing)
        End Sub

        Public Overloads Sub VerSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String, ByVal userState As Object)
            If (Me.VerSvcOperationCompleted Is Nothing) Then
                Me.VerSvcOperationCompleted = AddressOf Me.OnVerSvcOperationCompleted
            End If
            ' Completion goes to the VerSvc callback, and from there only to VerSvcCompleted.
            Me.InvokeAsync("VerSvc", New Object() {ei, ci, ti, li, pi}, Me.VerSvcOperationCompleted, userState)
        End Sub

        Private Sub OnVerSvcOperationCompleted(ByVal arg As Object)
            If (Not (Me.VerSvcCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The invoke results are passed on unchanged, so a failure or cancellation
                ' resurfaces when a handler reads Result.
                RaiseEvent VerSvcCompleted(Me, New VerSvcCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call that was started with this same userState object, whichever
            ' operation it was.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Returns True only for host localhost, in any case, on port 1024 or above; localhost with
        ''' no port uses http's default 80 and gives False, as does 127.0.0.1.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A non-empty string that is not an absolute URI makes this constructor throw
            ' UriFormatException.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValSvcCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw result array from InvokeAsync; only element 0 is used.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws InvalidOperationException if the call was cancelled, or
                ' TargetInvocationException wrapping the error if it failed, before results is
                ' indexed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VerSvcCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Same guard as ValSvcCompletedEventArgs.Result; a Nothing reply comes back as
                ' Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

Namespace Reg_AVS

    ''' <summary>
    ''' Handlers for ValSvcCompleted must match this signature; e.Result holds the Boolean reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub ValSvcCompletedEventHandler(ByVal sender As Object, ByVal e As ValSvcCompletedEventArgs)

    ''' <summary>
    ''' Handlers for VerSvcCompleted must match this signature; e.Result holds the String reply.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub VerSvcCompletedEventHandler(ByVal sender As Object, ByVal e As VerSvcCompletedEventArgs)

End Namespace
