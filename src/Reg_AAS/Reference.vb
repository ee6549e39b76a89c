' Wraps the ActSvc and DeactSvc operations of the AASSoap binding in a SoapHttpClientProtocol
' subclass, and each can be called blocking or event-based. Both operations send the same five
' strings in the same order and read back one Integer. Asynchronous calls go through InvokeAsync
' to a per-operation callback, created on first use, which wraps the outcome in
' ActSvcCompletedEventArgs or DeactSvcCompletedEventArgs and raises the matching event. The
' constructor loads the endpoint from application settings. The shadowed Url and
' UseDefaultCredentials properties share one flag, so default credentials turned on for a
' localhost endpoint are turned off again when the endpoint moves to a non-local host.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Reg_AAS

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AASSoap", [Namespace]:="http://www.licensing-service.example/")>  _
    Public Class AAS
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Created by ActSvcAsync on first use and then reused, so every asynchronous ActSvc call
        ''' shares one delegate to OnActSvcOperationCompleted.
        ''' </summary>
        Private ActSvcOperationCompleted As System.Threading.SendOrPostCallback

        Private DeactSvcOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' While False, the Url setter may switch default credentials off; it becomes True as soon
        ''' as any caller assigns UseDefaultCredentials, or at construction when the endpoint is not
        ''' local.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' Assigning through the shadowing Url property runs its setter, and the flag still
            ' holds its default False at this point.
            Me.Url = My.MySettings.Default.TranxTracker_v2_01_Reg_AAS_AAS
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Must come after the line above, because the UseDefaultCredentials setter has
                ' just set the flag to True; resetting it marks the credentials as automatic, so a
                ' later move to a non-local Url can undo them.
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' A non-local starting endpoint marks credentials as explicit, so later Url
                ' changes never touch UseDefaultCredentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: the client starts on host localhost, port 8080, with automatic
                ' credentials, and a URL on another host is then assigned; all three tests hold
                ' and credentials are switched off before the new Url takes effect. A move from
                ' one localhost URL to another, or any move after an explicit credential
                ' assignment, leaves them as they are.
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
                ' Any assignment counts as explicit, even of the current value, and from then on
                ' the Url setter stops changing credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event ActSvcCompleted As ActSvcCompletedEventHandler

        Public Event DeactSvcCompleted As DeactSvcCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.licensing-service.example/ActSvc", RequestNamespace:="http://www.licensing-service.example/", ResponseNamespace:="http://www.licensing-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ActSvc(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String) As Integer
            ' Invoke sends the array in parameter order as the wrapped literal request described
            ' by the attribute and blocks until the reply arrives; a SOAP fault comes back as a
            ' SoapException, not as a return value.
            Dim results() As Object = Me.Invoke("ActSvc", New Object() {ei, ci, ti, li, pi})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub ActSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String)
            ' The call then carries Nothing as userState, and the completion handler receives
            ' Nothing too.
            Me.ActSvcAsync(ei, ci, ti, li, pi, Nothing)
        End Sub

        Public Overloads Sub ActSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String, ByVal userState As Object)
            ' The delegate is created once and then reused, so repeated calls don't each build a
            ' new one.
            If (Me.ActSvcOperationCompleted Is Nothing) Then
                Me.ActSvcOperationCompleted = AddressOf Me.OnActSvcOperationCompleted
            End If
            ' Returns at once; when the call ends, InvokeAsync passes the cached callback an
            ' InvokeCompletedEventArgs holding results, error, cancelled flag and userState.
            Me.InvokeAsync("ActSvc", New Object() {ei, ci, ti, li, pi}, Me.ActSvcOperationCompleted, userState)
        End Sub

        Private Sub OnActSvcOperationCompleted(ByVal arg As Object)
            ' ActSvcCompletedEvent is the hidden field behind the ActSvcCompleted event; with no
            ' subscriber, the outcome, including any error, is dropped without building event
            ' arguments.
            If (Not (Me.ActSvcCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed on unchanged, so a failure or
                ' cancellation resurfaces when a handler reads Result.
                RaiseEvent ActSvcCompleted(Me, New ActSvcCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.licensing-service.example/DeactSvc", RequestNamespace:="http://www.licensing-service.example/", ResponseNamespace:="http://www.licensing-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeactSvc(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String) As Integer
            ' Same request shape and Integer reply as ActSvc, but sent under the DeactSvc action.
            Dim results() As Object = Me.Invoke("DeactSvc", New Object() {ei, ci, ti, li, pi})
            Return CType(results(0),Integer)
        End Function

        Public Overloads Sub DeactSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String)
            Me.DeactSvcAsync(ei, ci, ti, li, pi, Nothing)
        End Sub

        Public Overloads Sub DeactSvcAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal li As String, ByVal pi As String, ByVal userState As Object)
            If (Me.DeactSvcOperationCompleted Is Nothing) Then
                Me.DeactSvcOperationCompleted = AddressOf Me.OnDeactSvcOperationCompleted
            End If
            ' Has its own cached delegate, so DeactSvc completions reach DeactSvcCompleted and
            ' never ActSvcCompleted.
            Me.InvokeAsync("DeactSvc", New Object() {ei, ci, ti, li, pi}, Me.DeactSvcOperationCompleted, userState)
        End Sub

        Private Sub OnDeactSvcOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeactSvcCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DeactSvcCompleted(Me, New DeactSvcCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call that was started with this same userState object, whichever
            ' operation it was.
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A non-empty string that is not an absolute URI makes this constructor throw
            ' UriFormatException, which escapes from the constructor or from the Url setter.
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
    Public Class ActSvcCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the raw result array from InvokeAsync; Result reads only element 0.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                ' Throws before the array is read: InvalidOperationException if the call was
                ' cancelled, or TargetInvocationException wrapping the error if it failed.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DeactSvcCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Same guard as ActSvcCompletedEventArgs.Result, so results is indexed only after
                ' a successful DeactSvc call.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
End Namespace

Namespace Reg_AAS

    ''' <summary>
    ''' Handlers for ActSvcCompleted must match this signature; sender is the AAS client that raised
    ''' the event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub ActSvcCompletedEventHandler(ByVal sender As Object, ByVal e As ActSvcCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub DeactSvcCompletedEventHandler(ByVal sender As Object, ByVal e As DeactSvcCompletedEventArgs)

End Namespace
