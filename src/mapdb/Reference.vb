Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace mapdb
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="InteropTestBinding", [Namespace]:="http://soapinterop.org/")>  _
    Partial Public Class InteropTest
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Callback delegate for the async getURL call, created on first use and reused for later
        ''' calls.
        ''' </summary>
        Private getURLOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Plays the same role for latestVersion.
        ''' </summary>
        Private latestVersionOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' True once a caller has set UseDefaultCredentials, or when the URL was not local at
        ''' construction. While it is false, moving away from a local URL turns default credentials
        ''' off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            MyBase.New
            ' The endpoint comes from the application settings. A localhost address on port 1024
            ' or higher makes the proxy send the current user's Windows credentials.
            Me.Url = My.MySettings.Default.RTCWMapDownloader_mapdb_InteropTest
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
                ' Default credentials are dropped only when they were switched on automatically
                ' for a local endpoint and the new URL is not local. Moving from localhost:8080 to
                ' a remote host turns them off, while moving between two local ports keeps them.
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
                ' Marks the choice as explicit, so later Url changes leave it alone.
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        '''<remarks/>
        Public Event getURLCompleted As getURLCompletedEventHandler
        
        '''<remarks/>
        Public Event latestVersionCompleted As latestVersionCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://maps.example/rtcw/mapdownloader/downloadws.php/getURL", RequestNamespace:="http://soapinterop.org/", ResponseNamespace:="http://soapinterop.org/")>  _
        Public Function getURL(ByVal pk3name As String) As <System.Xml.Serialization.SoapElementAttribute("return")> String
            ' Sends getURL synchronously with the pk3 name as its only argument and blocks until
            ' the reply arrives. results(0) holds the returned string, and transport or SOAP
            ' faults surface as exceptions from Invoke.
            Dim results() As Object = Me.Invoke("getURL", New Object() {pk3name})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub getURLAsync(ByVal pk3name As String)
            ' Forwards the call with no user state.
            Me.getURLAsync(pk3name, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub getURLAsync(ByVal pk3name As String, ByVal userState As Object)
            If (Me.getURLOperationCompleted Is Nothing) Then
                Me.getURLOperationCompleted = AddressOf Me.OngetURLOperationCompleted
            End If
            ' Starts the call without blocking; when it ends, the cached delegate receives an
            ' InvokeCompletedEventArgs.
            Me.InvokeAsync("getURL", New Object() {pk3name}, Me.getURLOperationCompleted, userState)
        End Sub
        
        Private Sub OngetURLOperationCompleted(ByVal arg As Object)
            ' getURLCompletedEvent is the hidden backing field VB creates for the event. It is
            ' Nothing when no handler is attached, and the result is then discarded.
            If (Not (Me.getURLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Repackages the results, error, cancellation flag and user state into the typed
                ' args.
                RaiseEvent getURLCompleted(Me, New getURLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapRpcMethodAttribute("http://maps.example/rtcw/mapdownloader/downloadws.php/latestVersion", RequestNamespace:="http://soapinterop.org/", ResponseNamespace:="http://soapinterop.org/")>  _
        Public Function latestVersion(ByVal version As String) As <System.Xml.Serialization.SoapElementAttribute("return")> Boolean
            ' Follows the same pattern as getURL, but the first result is converted to Boolean.
            Dim results() As Object = Me.Invoke("latestVersion", New Object() {version})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub latestVersionAsync(ByVal version As String)
            Me.latestVersionAsync(version, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub latestVersionAsync(ByVal version As String, ByVal userState As Object)
            ' The delegate is created once, as for getURL.
            If (Me.latestVersionOperationCompleted Is Nothing) Then
                Me.latestVersionOperationCompleted = AddressOf Me.OnlatestVersionOperationCompleted
            End If
            Me.InvokeAsync("latestVersion", New Object() {version}, Me.latestVersionOperationCompleted, userState)
        End Sub
        
        Private Sub OnlatestVersionOperationCompleted(ByVal arg As Object)
            ' Raises latestVersionCompleted only when a handler is attached.
            If (Not (Me.latestVersionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent latestVersionCompleted(Me, New latestVersionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Only forwards to the base, which cancels the pending call registered under the same
            ' user state.
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Null or empty URLs count as not local before any parsing. Any other value must be an
            ' absolute URI, or the Uri constructor throws.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Local means the host localhost in any letter case and a port of 1024 or above:
            ' localhost:8080 is local, while localhost on default port 80 is not.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub getURLCompletedEventHandler(ByVal sender As Object, ByVal e As getURLCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class getURLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw result array from the SOAP reply; only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so these args can only be built from within this assembly, as the proxy's
        ''' completion callback does.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws if the call failed or was cancelled, before the array is read, so Result
                ' is usable only on success.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433")>  _
    Public Delegate Sub latestVersionCompletedEventHandler(ByVal sender As Object, ByVal e As latestVersionCompletedEventArgs)
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.1433"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class latestVersionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw reply array for latestVersion; only index 0 is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Checks for an error or cancellation the same way, then returns the first result
                ' as Boolean.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
End Namespace
