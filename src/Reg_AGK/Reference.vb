' Exposes the one InvokeGateKeeper operation of the AGK2Soap binding through a
' SoapHttpClientProtocol subclass; it sends three strings and reads back one String. The blocking
' method returns that string directly. The asynchronous path runs through InvokeAsync, a callback
' cached on first use, and the InvokeGateKeeperCompleted event, whose arguments give the same
' string through Result. The endpoint comes from application settings, and the Url and
' UseDefaultCredentials properties share a flag that lets default credentials granted to a
' localhost endpoint be withdrawn on a move to a non-local one, unless a caller set them
' explicitly.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Reg_AGK

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="AGK2Soap", [Namespace]:="http://www.licensing-service.example/")>  _
    Public Class AGK2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        Private InvokeGateKeeperOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only while default credentials were switched on automatically for a localhost
        ''' endpoint; only the constructor and the UseDefaultCredentials setter change it.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            Me.Url = My.MySettings.Default.TranxTracker_v2_01_Reg_AGK_AGK2
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                ' Placed after the line above, whose setter has just set the flag to True, so the
                ' automatic choice stays reversible.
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
                ' Example: the client starts on localhost, port 8080, with automatic credentials;
                ' assigning a URL on another host switches them off, while moving to localhost
                ' port 9000 keeps them on.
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
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event InvokeGateKeeperCompleted As InvokeGateKeeperCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.licensing-service.example/InvokeGateKeeper", RequestNamespace:="http://www.licensing-service.example/", ResponseNamespace:="http://www.licensing-service.example/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function InvokeGateKeeper(ByVal ei As String, ByVal ci As String, ByVal ti As String) As String
            ' Blocks until the reply arrives and sends only three arguments, in the order ei, ci,
            ' ti; a SOAP fault is thrown as a SoapException.
            Dim results() As Object = Me.Invoke("InvokeGateKeeper", New Object() {ei, ci, ti})
            ' A Nothing reply stays Nothing after the cast.
            Return CType(results(0),String)
        End Function

        Public Overloads Sub InvokeGateKeeperAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String)
            Me.InvokeGateKeeperAsync(ei, ci, ti, Nothing)
        End Sub

        Public Overloads Sub InvokeGateKeeperAsync(ByVal ei As String, ByVal ci As String, ByVal ti As String, ByVal userState As Object)
            ' Created once and reused for every asynchronous InvokeGateKeeper call.
            If (Me.InvokeGateKeeperOperationCompleted Is Nothing) Then
                Me.InvokeGateKeeperOperationCompleted = AddressOf Me.OnInvokeGateKeeperOperationCompleted
            End If
            Me.InvokeAsync("InvokeGateKeeper", New Object() {ei, ci, ti}, Me.InvokeGateKeeperOperationCompleted, userState)
        End Sub

        Private Sub OnInvokeGateKeeperOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the outcome, including any error, is dropped without building
            ' event arguments.
            If (Not (Me.InvokeGateKeeperCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent InvokeGateKeeperCompleted(Me, New InvokeGateKeeperCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending call that was started with this same userState object.
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' The endpoint counts as local only for host localhost, in any case, on port 1024 or
        ''' higher; a non-empty string that is not an absolute URI makes the Uri constructor throw
        ''' UriFormatException.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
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
    Public Class InvokeGateKeeperCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws InvalidOperationException for a cancelled call, or
                ' TargetInvocationException wrapping the failure, so the string is read only after
                ' success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace

Namespace Reg_AGK

    ''' <summary>
    ''' Handlers for InvokeGateKeeperCompleted must match this signature; e.Result holds the
    ''' returned string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.3053")>  _
    Public Delegate Sub InvokeGateKeeperCompletedEventHandler(ByVal sender As Object, ByVal e As InvokeGateKeeperCompletedEventArgs)

End Namespace
