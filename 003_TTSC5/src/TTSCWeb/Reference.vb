' SOAP client proxy for one web method, UpdatePresent, which sends a single string and returns a
' string. Callers can use it three ways: synchronously through Invoke, through the Begin/End
' IAsyncResult pair, or through the event-based UpdatePresentAsync. The event-based path has a
' completion callback that wraps the results in UpdatePresentCompletedEventArgs and raises
' UpdatePresentCompleted. The Url and UseDefaultCredentials properties shadow the base ones and
' share a flag that records whether credentials were set explicitly. Because of that flag, moving
' the endpoint off a local high-port host drops default credentials only if they had been turned
' on automatically.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace TTSCWeb
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="TTSCWebSoap", [Namespace]:="TTSCWeb")>  _
    Public Class TTSCWeb
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Private UpdatePresentOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once UseDefaultCredentials has been set through the shadowing property, or when the
        ''' constructor's URL is not local; while it is false, the Url setter may switch default
        ''' credentials back off.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            Me.Url = "http://localhost/TTSCWeb/TTSCWeb.asmx"
            ' The URL has no explicit port, so Uri reports 80; 80 is below 1024, so the check
            ' fails, the Else branch runs and the flag becomes true.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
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
                ' Clears default credentials only when they were turned on automatically for a
                ' local URL and the new URL is not local. For example, moving from localhost on
                ' port 8080 to another host clears them. It writes MyBase directly so the flag
                ' stays false.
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
                ' Setting through this property marks the choice as explicit, so later Url changes
                ' leave it untouched.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event UpdatePresentCompleted As UpdatePresentCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("TTSCWeb/UpdatePresent", RequestNamespace:="TTSCWeb", ResponseNamespace:="TTSCWeb", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdatePresent(ByVal strN As String) As String
            ' Invoke returns the response parts in order; element 0 holds the method's string
            ' return value.
            Dim results() As Object = Me.Invoke("UpdatePresent", New Object() {strN})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Function BeginUpdatePresent(ByVal strN As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UpdatePresent", New Object() {strN}, callback, asyncState)
        End Function
        
        '''<remarks/>
        Public Function EndUpdatePresent(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdatePresentAsync(ByVal strN As String)
            Me.UpdatePresentAsync(strN, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdatePresentAsync(ByVal strN As String, ByVal userState As Object)
            ' The callback delegate is created on first use and reused for every later
            ' asynchronous call.
            If (Me.UpdatePresentOperationCompleted Is Nothing) Then
                Me.UpdatePresentOperationCompleted = AddressOf Me.OnUpdatePresentOperationCompleted
            End If
            Me.InvokeAsync("UpdatePresent", New Object() {strN}, Me.UpdatePresentOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdatePresentOperationCompleted(ByVal arg As Object)
            ' UpdatePresentCompletedEvent is the event's backing delegate; with no subscribers,
            ' the completed call's results are dropped.
            If (Not (Me.UpdatePresentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdatePresentCompleted(Me, New UpdatePresentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Counts as local only when the host is localhost in any letter case and the port is 1024
        ''' or higher. Nothing or String.Empty returns false, and a malformed URL makes the Uri
        ''' constructor throw.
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdatePresentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled before the results are read, since
                ' results may then hold no value.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>  _
    Public Delegate Sub UpdatePresentCompletedEventHandler(ByVal sender As Object, ByVal e As UpdatePresentCompletedEventArgs)
End Namespace
