' A SOAP client proxy for a remote error-listener service that has three operations: send an error
' message, get version information and get a log path. Each operation is offered two ways: as a
' blocking call through Invoke, and as an event-based call through InvokeAsync, whose callback
' wraps the outcome in event args and raises that operation's Completed event. The constructor
' reads the endpoint from application settings. The shadowed Url and UseDefaultCredentials
' properties work together: default credentials that the constructor turned on for a local
' endpoint are turned off again when the URL moves to a non-local host, unless the caller has set
' them directly. Set_Error_MessageCompletedEventArgs gives the reply string and rethrows a stored
' error when the result is read.
Namespace com.ixlato.www

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="clsErrorListenerSoap", [Namespace]:="http://www.mn-net.com/UVVIS_Error_Listener/")>  _
    Public Class clsErrorListener
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Callback delegates are created on the first async call to each operation and reused for
        ''' every later call.
        ''' </summary>
        Private Set_Error_MessageOperationCompleted As System.Threading.SendOrPostCallback

        Private Get_Version_InformationOperationCompleted As System.Threading.SendOrPostCallback

        Private Get_Log_PathOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' False only when the constructor turned on default credentials by itself for a local
        ''' endpoint. Any direct assignment to UseDefaultCredentials sets it to True.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        Public Sub New()
            MyBase.New
            ' This assignment goes through the shadowed Url setter below. The flag is still False
            ' here, so that setter's check runs against the base class's starting URL.
            Me.Url = Global.GARRAVIO.My.MySettings.Default.GARRAVIO_com_ixlato_www_clsErrorListener
            ' For example, an endpoint on localhost at port 8080 counts as local, so default
            ' credentials are turned on automatically.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' Marking the flag True for a non-local endpoint means a later Url change never
                ' clears credentials.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Example: constructed with a localhost:8080 endpoint, the flag is False and
                ' credentials are on. Setting Url to a remote host then meets all three
                ' conditions, so the credentials are cleared. If the caller had set
                ' UseDefaultCredentials in between, the flag would be True and they would stay as
                ' they are.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' This writes through MyBase so the flag stays False. The shadowed setter
                    ' would mark the value as chosen by the caller.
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
                ' Every assignment sets the flag, even one that repeats the current value.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property

        Public Event Set_Error_MessageCompleted As Set_Error_MessageCompletedEventHandler

        Public Event Get_Version_InformationCompleted As Get_Version_InformationCompletedEventHandler

        Public Event Get_Log_PathCompleted As Get_Log_PathCompletedEventHandler

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.mn-net.com/UVVIS_Error_Listener/Set_Error_Message", RequestNamespace:="http://www.mn-net.com/UVVIS_Error_Listener/", ResponseNamespace:="http://www.mn-net.com/UVVIS_Error_Listener/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Set_Error_Message(ByVal Message As String) As String
            ' Invoke blocks until the reply arrives. The first element holds the operation's
            ' return value, and a SOAP fault surfaces as an exception thrown from Invoke.
            Dim results() As Object = Me.Invoke("Set_Error_Message", New Object() {Message})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub Set_Error_MessageAsync(ByVal Message As String)
            Me.Set_Error_MessageAsync(Message, Nothing)
        End Sub

        ''' <summary>
        ''' userState identifies this call in the Completed event and is the key that CancelAsync
        ''' uses to cancel it.
        ''' </summary>
        Public Overloads Sub Set_Error_MessageAsync(ByVal Message As String, ByVal userState As Object)
            If (Me.Set_Error_MessageOperationCompleted Is Nothing) Then
                Me.Set_Error_MessageOperationCompleted = AddressOf Me.OnSet_Error_MessageOperationCompleted
            End If
            Me.InvokeAsync("Set_Error_Message", New Object() {Message}, Me.Set_Error_MessageOperationCompleted, userState)
        End Sub

        Private Sub OnSet_Error_MessageOperationCompleted(ByVal arg As Object)
            ' Tests the event's hidden backing delegate, so no args object is built when no
            ' handler is attached.
            If (Not (Me.Set_Error_MessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Set_Error_MessageCompleted(Me, New Set_Error_MessageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.mn-net.com/UVVIS_Error_Listener/Get_Version_Information", RequestNamespace:="http://www.mn-net.com/UVVIS_Error_Listener/", ResponseNamespace:="http://www.mn-net.com/UVVIS_Error_Listener/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_Version_Information() As String
            ' New Object(-1) {} is an empty array, because this operation takes no parameters.
            Dim results() As Object = Me.Invoke("Get_Version_Information", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub Get_Version_InformationAsync()
            Me.Get_Version_InformationAsync(Nothing)
        End Sub

        Public Overloads Sub Get_Version_InformationAsync(ByVal userState As Object)
            If (Me.Get_Version_InformationOperationCompleted Is Nothing) Then
                Me.Get_Version_InformationOperationCompleted = AddressOf Me.OnGet_Version_InformationOperationCompleted
            End If
            Me.InvokeAsync("Get_Version_Information", New Object(-1) {}, Me.Get_Version_InformationOperationCompleted, userState)
        End Sub

        Private Sub OnGet_Version_InformationOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_Version_InformationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_Version_InformationCompleted(Me, New Get_Version_InformationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.mn-net.com/UVVIS_Error_Listener/Get_Log_Path", RequestNamespace:="http://www.mn-net.com/UVVIS_Error_Listener/", ResponseNamespace:="http://www.mn-net.com/UVVIS_Error_Listener/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get_Log_Path() As String
            Dim results() As Object = Me.Invoke("Get_Log_Path", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Overloads Sub Get_Log_PathAsync()
            Me.Get_Log_PathAsync(Nothing)
        End Sub

        Public Overloads Sub Get_Log_PathAsync(ByVal userState As Object)
            If (Me.Get_Log_PathOperationCompleted Is Nothing) Then
                Me.Get_Log_PathOperationCompleted = AddressOf Me.OnGet_Log_PathOperationCompleted
            End If
            Me.InvokeAsync("Get_Log_Path", New Object(-1) {}, Me.Get_Log_PathOperationCompleted, userState)
        End Sub

        Private Sub OnGet_Log_PathOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get_Log_PathCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent Get_Log_PathCompleted(Me, New Get_Log_PathCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' A call cancelled this way still completes, with Cancelled set to True, so its handler
        ''' must check Cancelled before reading Result.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        ''' <summary>
        ''' Returns False for Nothing or empty input.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' A relative or malformed URL makes the Uri constructor throw, and the exception
            ' reaches the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Set_Error_MessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the reply values. Only the first element is read.
        ''' </summary>
        Private results() As Object

        Public Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, so the result can be read only after
                ' a successful call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

End Namespace
