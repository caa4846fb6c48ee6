' Wraps two SOAP web services in client proxy classes built on SoapHttpClientProtocol. The larger
' class offers each remote operation in three forms: a blocking Invoke call, a Begin/End pair on
' IAsyncResult, and an event-based Async overload. That Async overload's completion passes through
' a cached SendOrPostCallback to a private handler, which raises a typed Completed event. Each
' call into the base class passes its arguments as an object array in declaration order and takes
' the reply from element zero of the results. Delegate types give the Completed events their
' signatures. The smaller class sends a login and fetches a server URL string.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding Name and Namespace identify the SOAP binding this proxy speaks, and every method
''' attribute below repeats the same namespace for its request and response elements.
''' DebuggerStepThrough makes the debugger step over these members, so a breakpoint must be set
''' inside one to stop here. DesignerCategory code keeps designers from opening the class as a
''' design surface.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ElraVikEmailSvcSoap", [Namespace]:="http://tempuri.org/")>  _
Public Class ElraVikEmailSvc
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Completion callback for MergeEmailAsync, created on first use and reused afterwards.
    ''' InvokeAsync posts the finished call to this delegate through the synchronization context
    ''' captured when the call started. When the call began on a UI thread,
    ''' OnMergeEmailOperationCompleted therefore runs on that thread.
    ''' </summary>
    Private MergeEmailOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Stays Nothing until ShowMergeTemplatesAsync is first called, then points at
    ''' OnShowMergeTemplatesOperationCompleted for the life of the instance.
    ''' </summary>
    Private ShowMergeTemplatesOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Same lazy caching as the fields above. Keeping one field per operation means each completion
    ''' is routed to its own private handler and so to its own Completed event.
    ''' </summary>
    Private ShowModulesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ShowCountryOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ShowStatusOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' RecordSearch and RecordSearchV2 keep separate callbacks, so their completions raise
    ''' different events even when both are pending at once.
    ''' </summary>
    Private RecordSearchOperationCompleted As System.Threading.SendOrPostCallback
    
    Private RecordSearchV2OperationCompleted As System.Threading.SendOrPostCallback
    
    Private ShowCurrentRecordOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ShowDocumentCategoryOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetEmailRecipientsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetAttachedDocumentsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SaveDocumentOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' Last of the per-operation callbacks; SaveDocumentByRecordIDAsync fills it on first use.
    ''' </summary>
    Private SaveDocumentByRecordIDOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        ' Runs the base protocol setup first, so the Url assignment below lands on an initialized
        ' client.
        MyBase.New
        ' Default endpoint is an address on the local machine. Each call on this instance goes to
        ' whatever Url holds at call time, so callers redirect the proxy by assigning Url after
        ' construction and before the first call.
        Me.Url = "http://localhost/WebTMSV31-Development-OutlookMerge/WebSvc/ElraVikEmailSvc.asmx"
    End Sub
    
    '''<remarks/>
    Public Event MergeEmailCompleted As MergeEmailCompletedEventHandler
    
    '''<remarks/>
    Public Event ShowMergeTemplatesCompleted As ShowMergeTemplatesCompletedEventHandler
    
    '''<remarks/>
    Public Event ShowModulesCompleted As ShowModulesCompletedEventHandler
    
    '''<remarks/>
    Public Event ShowCountryCompleted As ShowCountryCompletedEventHandler
    
    '''<remarks/>
    Public Event ShowStatusCompleted As ShowStatusCompletedEventHandler
    
    '''<remarks/>
    Public Event RecordSearchCompleted As RecordSearchCompletedEventHandler
    
    '''<remarks/>
    Public Event RecordSearchV2Completed As RecordSearchV2CompletedEventHandler
    
    '''<remarks/>
    Public Event ShowCurrentRecordCompleted As ShowCurrentRecordCompletedEventHandler
    
    '''<remarks/>
    Public Event ShowDocumentCategoryCompleted As ShowDocumentCategoryCompletedEventHandler
    
    '''<remarks/>
    Public Event GetEmailRecipientsCompleted As GetEmailRecipientsCompletedEventHandler
    
    '''<remarks/>
    Public Event GetAttachedDocumentsCompleted As GetAttachedDocumentsCompletedEventHandler
    
    '''<remarks/>
    Public Event SaveDocumentCompleted As SaveDocumentCompletedEventHandler
    
    '''<remarks/>
    Public Event SaveDocumentByRecordIDCompleted As SaveDocumentByRecordIDCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MergeEmail", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function MergeEmail(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As Integer, ByVal intModuleID As Integer, ByVal intRecordOwnerID As Integer, ByVal intTemplateID As Integer) As MergedEmail
        ' Invoke finds the SoapDocumentMethod attribute by looking up, on this class, the method
        ' named by the first argument, so that string must stay equal to the method's own name.
        ' The object array is serialized by position against the parameter list, so its order must
        ' match the signature: two credential strings, then four Integers. A SOAP fault is thrown
        ' to the caller as a SoapException, and a transport failure as a WebException.
        Dim results() As Object = Me.Invoke("MergeEmail", New Object() {strUserName, strPassword, intRecordID, intModuleID, intRecordOwnerID, intTemplateID})
        ' The results array holds the return value first, followed by any ByRef values, and this
        ' operation has none. The explicit CType turns the deserialized object into MergedEmail
        ' and throws InvalidCastException if the reply holds another type.
        Return CType(results(0),MergedEmail)
    End Function
    
    '''<remarks/>
    Public Function BeginMergeEmail(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As Integer, ByVal intModuleID As Integer, ByVal intRecordOwnerID As Integer, ByVal intTemplateID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking and returns the IAsyncResult at once. The
        ' callback runs when the reply arrives, and asyncState comes back through
        ' IAsyncResult.AsyncState for the caller's own bookkeeping. The argument array must match
        ' the synchronous version element for element.
        Return Me.BeginInvoke("MergeEmail", New Object() {strUserName, strPassword, intRecordID, intModuleID, intRecordOwnerID, intTemplateID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndMergeEmail(ByVal asyncResult As System.IAsyncResult) As MergedEmail
        ' EndInvoke blocks until the request started by BeginMergeEmail completes. Any fault or
        ' network error from that request is thrown here, not in the callback, so pass the
        ' IAsyncResult returned by BeginMergeEmail on this same instance.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Same unpacking as the blocking path: element zero, cast to MergedEmail.
        Return CType(results(0),MergedEmail)
    End Function
    
    '''<remarks/>
    Public Overloads Sub MergeEmailAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As Integer, ByVal intModuleID As Integer, ByVal intRecordOwnerID As Integer, ByVal intTemplateID As Integer)
        ' Forwards with Nothing as userState, so MergeEmailCompleted handlers receive no caller
        ' token to tell concurrent calls apart.
        Me.MergeEmailAsync(strUserName, strPassword, intRecordID, intModuleID, intRecordOwnerID, intTemplateID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub MergeEmailAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As Integer, ByVal intModuleID As Integer, ByVal intRecordOwnerID As Integer, ByVal intTemplateID As Integer, ByVal userState As Object)
        ' Builds the completion delegate on the first asynchronous MergeEmail call and keeps it in
        ' the field, so later calls reuse it instead of allocating a new one.
        If (Me.MergeEmailOperationCompleted Is Nothing) Then
            ' AddressOf binds the handler of this instance, so completions are raised as events of
            ' the proxy object that started the call.
            Me.MergeEmailOperationCompleted = AddressOf Me.OnMergeEmailOperationCompleted
        End If
        ' InvokeAsync returns right away and tracks the pending call under userState. It posts the
        ' outcome, including any error or cancellation, to MergeEmailOperationCompleted. A failure
        ' of the remote call does not surface here; it arrives in the Error of the completion
        ' event.
        Me.InvokeAsync("MergeEmail", New Object() {strUserName, strPassword, intRecordID, intModuleID, intRecordOwnerID, intTemplateID}, Me.MergeEmailOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Runs when an asynchronous MergeEmail call finishes, in the context captured at its start,
    ''' and turns the untyped completion data into the typed event.
    ''' </summary>
    Private Sub OnMergeEmailOperationCompleted(ByVal arg As Object)
        ' MergeEmailCompletedEvent is the hidden backing field Visual Basic creates for the
        ' MergeEmailCompleted event. It is Nothing when no handler is attached, and in that case
        ' the outcome is dropped without building event arguments.
        If (Not (Me.MergeEmailCompletedEvent) Is Nothing) Then
            ' The base class hands InvokeCompletedEventArgs to callbacks registered through
            ' InvokeAsync, so this cast matches what the callback receives.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Copies the results array, error, cancel flag and user state into
            ' MergeEmailCompletedEventArgs. Handlers should check Error and Cancelled before
            ' relying on a result.
            RaiseEvent MergeEmailCompleted(Me, New MergeEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ShowMergeTemplates", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ShowMergeTemplates(ByVal strUserName As String, ByVal strPassword As String) As String
        ' Two credential strings make up the whole request. The action name passed to Invoke must
        ' match this method's name so the base class finds the attribute above.
        Dim results() As Object = Me.Invoke("ShowMergeTemplates", New Object() {strUserName, strPassword})
        ' The reply is one string in element zero. CType of Nothing to String yields Nothing, so a
        ' missing value reaches the caller as Nothing rather than as an error.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginShowMergeTemplates(ByVal strUserName As String, ByVal strPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin half of the pattern. Pair each returned IAsyncResult with exactly one
        ' EndShowMergeTemplates call to collect either the string or the error.
        Return Me.BeginInvoke("ShowMergeTemplates", New Object() {strUserName, strPassword}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndShowMergeTemplates(ByVal asyncResult As System.IAsyncResult) As String
        ' Waits for the matching BeginShowMergeTemplates request to finish and rethrows any
        ' failure stored with it.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Element zero holds the template reply string.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ShowMergeTemplatesAsync(ByVal strUserName As String, ByVal strPassword As String)
        ' Passes Nothing as the state, so ShowMergeTemplatesCompleted handlers get no caller
        ' token.
        Me.ShowMergeTemplatesAsync(strUserName, strPassword, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ShowMergeTemplatesAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal userState As Object)
        ' One-time setup of the completion delegate shared by every ShowMergeTemplatesAsync call
        ' on this instance.
        If (Me.ShowMergeTemplatesOperationCompleted Is Nothing) Then
            Me.ShowMergeTemplatesOperationCompleted = AddressOf Me.OnShowMergeTemplatesOperationCompleted
        End If
        ' Queues the request and returns. The result, error or cancellation reaches
        ' ShowMergeTemplatesCompleted through the cached callback, tagged with userState.
        Me.InvokeAsync("ShowMergeTemplates", New Object() {strUserName, strPassword}, Me.ShowMergeTemplatesOperationCompleted, userState)
    End Sub
    
    Private Sub OnShowMergeTemplatesOperationCompleted(ByVal arg As Object)
        ' Skips building event arguments when nothing listens to ShowMergeTemplatesCompleted,
        ' because the backing field is Nothing until a handler is added.
        If (Not (Me.ShowMergeTemplatesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Raised on the captured context, so a handler whose call began on a UI thread runs on
            ' that thread and can touch its controls.
            RaiseEvent ShowMergeTemplatesCompleted(Me, New ShowMergeTemplatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ShowModules", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ShowModules(ByVal strUserName As String, ByVal strPassword As String) As String
        ' Same two-credential request as ShowMergeTemplates, sent under the ShowModules action.
        Dim results() As Object = Me.Invoke("ShowModules", New Object() {strUserName, strPassword})
        ' Returns the reply text from element zero, or Nothing if no value came back.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginShowModules(ByVal strUserName As String, ByVal strPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Non-blocking start of ShowModules. asyncState travels back unchanged through
        ' IAsyncResult.AsyncState.
        Return Me.BeginInvoke("ShowModules", New Object() {strUserName, strPassword}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndShowModules(ByVal asyncResult As System.IAsyncResult) As String
        ' Needs the IAsyncResult produced by BeginShowModules on this instance. It waits for
        ' completion and throws any stored error.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ShowModulesAsync(ByVal strUserName As String, ByVal strPassword As String)
        ' Convenience overload that supplies Nothing for userState.
        Me.ShowModulesAsync(strUserName, strPassword, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ShowModulesAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal userState As Object)
        ' The first ShowModulesAsync call creates the delegate, and later calls reuse the field.
        If (Me.ShowModulesOperationCompleted Is Nothing) Then
            Me.ShowModulesOperationCompleted = AddressOf Me.OnShowModulesOperationCompleted
        End If
        ' Argument order, user name then password, matches the Invoke version so both send the
        ' same request body.
        Me.InvokeAsync("ShowModules", New Object() {strUserName, strPassword}, Me.ShowModulesOperationCompleted, userState)
    End Sub
    
    Private Sub OnShowModulesOperationCompleted(ByVal arg As Object)
        ' Does nothing when ShowModulesCompleted has no subscribers.
        If (Not (Me.ShowModulesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Wraps the four completion values in ShowModulesCompletedEventArgs and raises the
            ' event with this proxy as sender.
            RaiseEvent ShowModulesCompleted(Me, New ShowModulesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ShowCountry", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ShowCountry(ByVal strUserName As String, ByVal strPassword As String) As String
        ' Credentials only, under the ShowCountry action. The reply string is taken from element
        ' zero on the next line.
        Dim results() As Object = Me.Invoke("ShowCountry", New Object() {strUserName, strPassword})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginShowCountry(ByVal strUserName As String, ByVal strPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts ShowCountry without blocking. The callback and asyncState are handed to the base
        ' class untouched.
        Return Me.BeginInvoke("ShowCountry", New Object() {strUserName, strPassword}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndShowCountry(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any failure of the request started by BeginShowCountry and otherwise returns
        ' its reply string.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ShowCountryAsync(ByVal strUserName As String, ByVal strPassword As String)
        Me.ShowCountryAsync(strUserName, strPassword, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ShowCountryAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal userState As Object)
        ' Creates the ShowCountry completion delegate once per instance.
        If (Me.ShowCountryOperationCompleted Is Nothing) Then
            Me.ShowCountryOperationCompleted = AddressOf Me.OnShowCountryOperationCompleted
        End If
        ' Event-based path. Completion arrives in ShowCountryCompleted with the userState given
        ' here.
        Me.InvokeAsync("ShowCountry", New Object() {strUserName, strPassword}, Me.ShowCountryOperationCompleted, userState)
    End Sub
    
    Private Sub OnShowCountryOperationCompleted(ByVal arg As Object)
        ' Raises ShowCountryCompleted only when a handler is attached.
        If (Not (Me.ShowCountryCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ShowCountryCompleted(Me, New ShowCountryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ShowStatus", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ShowStatus(ByVal strUserName As String, ByVal strPassword As String, ByVal strModuleID As String) As String
        ' The third argument is a module identifier sent as text. Because Option Strict is Off, an
        ' Integer passed here is converted to String implicitly rather than rejected at compile
        ' time.
        Dim results() As Object = Me.Invoke("ShowStatus", New Object() {strUserName, strPassword, strModuleID})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginShowStatus(ByVal strUserName As String, ByVal strPassword As String, ByVal strModuleID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same three values in the same order as the blocking call, plus the callback and state
        ' for the Begin/End pattern.
        Return Me.BeginInvoke("ShowStatus", New Object() {strUserName, strPassword, strModuleID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndShowStatus(ByVal asyncResult As System.IAsyncResult) As String
        ' Blocks until the ShowStatus request completes, then unpacks element zero as its string
        ' reply.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ShowStatusAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strModuleID As String)
        ' Forwards strModuleID unchanged and supplies Nothing for userState.
        Me.ShowStatusAsync(strUserName, strPassword, strModuleID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ShowStatusAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strModuleID As String, ByVal userState As Object)
        ' Lazy creation of the ShowStatus completion delegate.
        If (Me.ShowStatusOperationCompleted Is Nothing) Then
            Me.ShowStatusOperationCompleted = AddressOf Me.OnShowStatusOperationCompleted
        End If
        ' Three-value request posted asynchronously. Its outcome goes to
        ' OnShowStatusOperationCompleted through the cached delegate.
        Me.InvokeAsync("ShowStatus", New Object() {strUserName, strPassword, strModuleID}, Me.ShowStatusOperationCompleted, userState)
    End Sub
    
    Private Sub OnShowStatusOperationCompleted(ByVal arg As Object)
        ' Without subscribers the completion is ignored.
        If (Not (Me.ShowStatusCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ShowStatusCompleted(Me, New ShowStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecordSearch", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RecordSearch(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String) As String
        ' Twelve values in a fixed order: the credentials, then ten String search fields from
        ' strTM to strIntClass. Element names come from the parameter list and values from this
        ' array by position. Reordering one without the other would therefore send values under
        ' the wrong element names.
        Dim results() As Object = Me.Invoke("RecordSearch", New Object() {strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass})
        ' The whole search reply arrives as one string in element zero, in whatever format the
        ' service produces.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginRecordSearch(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin form of RecordSearch. Its argument array must stay identical in order to the one
        ' in RecordSearch.
        Return Me.BeginInvoke("RecordSearch", New Object() {strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndRecordSearch(ByVal asyncResult As System.IAsyncResult) As String
        ' Completes a BeginRecordSearch call and throws its error if it failed.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub RecordSearchAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String)
        ' Forwards all twelve values unchanged, with Nothing as userState.
        Me.RecordSearchAsync(strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub RecordSearchAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String, ByVal userState As Object)
        ' RecordSearch has its own cached callback, separate from RecordSearchV2.
        If (Me.RecordSearchOperationCompleted Is Nothing) Then
            Me.RecordSearchOperationCompleted = AddressOf Me.OnRecordSearchOperationCompleted
        End If
        ' The asynchronous request carries the same twelve values as the blocking call. Its result
        ' reaches RecordSearchCompleted.
        Me.InvokeAsync("RecordSearch", New Object() {strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass}, Me.RecordSearchOperationCompleted, userState)
    End Sub
    
    Private Sub OnRecordSearchOperationCompleted(ByVal arg As Object)
        ' Checks the backing field of RecordSearchCompleted before doing any work.
        If (Not (Me.RecordSearchCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Passes the results array and status to RecordSearchCompletedEventArgs for handlers
            ' to read.
            RaiseEvent RecordSearchCompleted(Me, New RecordSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/RecordSearchV2", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function RecordSearchV2(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String, ByVal strRecordRef As String, ByVal strClient As String, ByVal strAgent As String, ByVal strActive As String) As String
        ' Sixteen values: the same twelve as RecordSearch in the same order, then strRecordRef,
        ' strClient, strAgent and strActive appended at the end. strActive is a String, so
        ' whatever flag text the service accepts has to be passed literally.
        Dim results() As Object = Me.Invoke("RecordSearchV2", New Object() {strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass, strRecordRef, strClient, strAgent, strActive})
        ' The reply is a single string from element zero, just as in RecordSearch.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginRecordSearchV2(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String, ByVal strRecordRef As String, ByVal strClient As String, ByVal strAgent As String, ByVal strActive As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin form with all sixteen search values followed by the callback and state.
        Return Me.BeginInvoke("RecordSearchV2", New Object() {strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass, strRecordRef, strClient, strAgent, strActive}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndRecordSearchV2(ByVal asyncResult As System.IAsyncResult) As String
        ' Waits for the RecordSearchV2 request and returns its reply string or throws its error.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub RecordSearchV2Async(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String, ByVal strRecordRef As String, ByVal strClient As String, ByVal strAgent As String, ByVal strActive As String)
        ' Convenience overload that adds Nothing as userState after the sixteenth value.
        Me.RecordSearchV2Async(strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass, strRecordRef, strClient, strAgent, strActive, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub RecordSearchV2Async(ByVal strUserName As String, ByVal strPassword As String, ByVal strTM As String, ByVal strModuleID As String, ByVal strCountryID As String, ByVal strFileRef As String, ByVal strStatusID As String, ByVal strOwner As String, ByVal strOtherParty As String, ByVal strAppNo As String, ByVal strRegNo As String, ByVal strIntClass As String, ByVal strRecordRef As String, ByVal strClient As String, ByVal strAgent As String, ByVal strActive As String, ByVal userState As Object)
        ' Creates the RecordSearchV2 completion delegate on first use.
        If (Me.RecordSearchV2OperationCompleted Is Nothing) Then
            Me.RecordSearchV2OperationCompleted = AddressOf Me.OnRecordSearchV2OperationCompleted
        End If
        ' Sixteen-value request posted asynchronously. The outcome arrives in
        ' RecordSearchV2Completed.
        Me.InvokeAsync("RecordSearchV2", New Object() {strUserName, strPassword, strTM, strModuleID, strCountryID, strFileRef, strStatusID, strOwner, strOtherParty, strAppNo, strRegNo, strIntClass, strRecordRef, strClient, strAgent, strActive}, Me.RecordSearchV2OperationCompleted, userState)
    End Sub
    
    Private Sub OnRecordSearchV2OperationCompleted(ByVal arg As Object)
        ' Ignores the completion when RecordSearchV2Completed has no handlers.
        If (Not (Me.RecordSearchV2CompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Raises the V2 event with typed arguments built from the base completion data.
            RaiseEvent RecordSearchV2Completed(Me, New RecordSearchV2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ShowCurrentRecord", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ShowCurrentRecord(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordList As String) As String
        ' strRecordList is sent as one string, so any list format inside it is a matter between
        ' caller and service.
        Dim results() As Object = Me.Invoke("ShowCurrentRecord", New Object() {strUserName, strPassword, strRecordList})
        ' Reply string from element zero, or Nothing if none came back.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginShowCurrentRecord(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordList As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts ShowCurrentRecord asynchronously with the same three values.
        Return Me.BeginInvoke("ShowCurrentRecord", New Object() {strUserName, strPassword, strRecordList}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndShowCurrentRecord(ByVal asyncResult As System.IAsyncResult) As String
        ' Ends a BeginShowCurrentRecord call and unpacks its string.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ShowCurrentRecordAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordList As String)
        ' Forwards strRecordList and supplies Nothing as userState.
        Me.ShowCurrentRecordAsync(strUserName, strPassword, strRecordList, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ShowCurrentRecordAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordList As String, ByVal userState As Object)
        ' Lazy creation of the ShowCurrentRecord callback.
        If (Me.ShowCurrentRecordOperationCompleted Is Nothing) Then
            Me.ShowCurrentRecordOperationCompleted = AddressOf Me.OnShowCurrentRecordOperationCompleted
        End If
        ' Posts the request. The outcome reaches ShowCurrentRecordCompleted tagged with userState.
        Me.InvokeAsync("ShowCurrentRecord", New Object() {strUserName, strPassword, strRecordList}, Me.ShowCurrentRecordOperationCompleted, userState)
    End Sub
    
    Private Sub OnShowCurrentRecordOperationCompleted(ByVal arg As Object)
        ' Does nothing without subscribers to ShowCurrentRecordCompleted.
        If (Not (Me.ShowCurrentRecordCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ShowCurrentRecordCompleted(Me, New ShowCurrentRecordCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/ShowDocumentCategory", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function ShowDocumentCategory(ByVal strUserName As String, ByVal strPassword As String) As String
        ' Credentials-only request under the ShowDocumentCategory action.
        Dim results() As Object = Me.Invoke("ShowDocumentCategory", New Object() {strUserName, strPassword})
        ' The category reply arrives as one string in element zero.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginShowDocumentCategory(ByVal strUserName As String, ByVal strPassword As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin form of ShowDocumentCategory.
        Return Me.BeginInvoke("ShowDocumentCategory", New Object() {strUserName, strPassword}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndShowDocumentCategory(ByVal asyncResult As System.IAsyncResult) As String
        ' Completes the Begin call, rethrowing any failure.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub ShowDocumentCategoryAsync(ByVal strUserName As String, ByVal strPassword As String)
        Me.ShowDocumentCategoryAsync(strUserName, strPassword, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub ShowDocumentCategoryAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal userState As Object)
        ' Creates the ShowDocumentCategory callback once per instance.
        If (Me.ShowDocumentCategoryOperationCompleted Is Nothing) Then
            Me.ShowDocumentCategoryOperationCompleted = AddressOf Me.OnShowDocumentCategoryOperationCompleted
        End If
        ' Posts the request. Results reach ShowDocumentCategoryCompleted.
        Me.InvokeAsync("ShowDocumentCategory", New Object() {strUserName, strPassword}, Me.ShowDocumentCategoryOperationCompleted, userState)
    End Sub
    
    Private Sub OnShowDocumentCategoryOperationCompleted(ByVal arg As Object)
        ' Raises the event only when a handler is attached.
        If (Not (Me.ShowDocumentCategoryCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent ShowDocumentCategoryCompleted(Me, New ShowDocumentCategoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetEmailRecipients", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetEmailRecipients(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer) As <System.Xml.Serialization.XmlArrayItemAttribute("EmailRecpient")> EmailRecipient()
        ' intRecordID is declared String here while intModuleID is Integer, and the serializer
        ' writes each by its declared type. The return type's XmlArrayItem attribute means each
        ' array entry is read from items with exactly that element name. Items under any other
        ' name would not be placed into the array.
        Dim results() As Object = Me.Invoke("GetEmailRecipients", New Object() {strUserName, strPassword, intRecordID, intModuleID})
        ' CType of Nothing yields Nothing, so callers should test for Nothing as well as for a
        ' zero-length array before looping over recipients.
        Return CType(results(0),EmailRecipient())
    End Function
    
    '''<remarks/>
    Public Function BeginGetEmailRecipients(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin form with the same four values, String record id then Integer module id.
        Return Me.BeginInvoke("GetEmailRecipients", New Object() {strUserName, strPassword, intRecordID, intModuleID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetEmailRecipients(ByVal asyncResult As System.IAsyncResult) As EmailRecipient()
        ' Waits for the BeginGetEmailRecipients request and rethrows its error if it failed.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Unpacks the same array type as the blocking call.
        Return CType(results(0),EmailRecipient())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetEmailRecipientsAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer)
        ' Supplies Nothing as userState and forwards the four values unchanged.
        Me.GetEmailRecipientsAsync(strUserName, strPassword, intRecordID, intModuleID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetEmailRecipientsAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer, ByVal userState As Object)
        ' Lazy creation of the GetEmailRecipients callback.
        If (Me.GetEmailRecipientsOperationCompleted Is Nothing) Then
            Me.GetEmailRecipientsOperationCompleted = AddressOf Me.OnGetEmailRecipientsOperationCompleted
        End If
        ' Posts the four-value request. The array result is delivered through
        ' GetEmailRecipientsCompleted.
        Me.InvokeAsync("GetEmailRecipients", New Object() {strUserName, strPassword, intRecordID, intModuleID}, Me.GetEmailRecipientsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetEmailRecipientsOperationCompleted(ByVal arg As Object)
        ' Skips the work when GetEmailRecipientsCompleted has no handlers.
        If (Not (Me.GetEmailRecipientsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Passes the raw results array to GetEmailRecipientsCompletedEventArgs. The recipient
            ' array is element zero of it.
            RaiseEvent GetEmailRecipientsCompleted(Me, New GetEmailRecipientsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetAttachedDocuments", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetAttachedDocuments(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer) As AttachedDocument()
        ' Same four-value request shape as GetEmailRecipients under a different action. The return
        ' type has no XmlArrayItem override, so array items use the serializer's default element
        ' name for AttachedDocument.
        Dim results() As Object = Me.Invoke("GetAttachedDocuments", New Object() {strUserName, strPassword, intRecordID, intModuleID})
        ' Casts element zero to AttachedDocument(), which is Nothing when the reply held no array.
        Return CType(results(0),AttachedDocument())
    End Function
    
    '''<remarks/>
    Public Function BeginGetAttachedDocuments(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin form of GetAttachedDocuments with the same argument order.
        Return Me.BeginInvoke("GetAttachedDocuments", New Object() {strUserName, strPassword, intRecordID, intModuleID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetAttachedDocuments(ByVal asyncResult As System.IAsyncResult) As AttachedDocument()
        ' Completes the Begin call, rethrowing any failure.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        ' Unpacks the document array from element zero.
        Return CType(results(0),AttachedDocument())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetAttachedDocumentsAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer)
        ' Forwards with Nothing as userState.
        Me.GetAttachedDocumentsAsync(strUserName, strPassword, intRecordID, intModuleID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetAttachedDocumentsAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal intRecordID As String, ByVal intModuleID As Integer, ByVal userState As Object)
        ' Creates the GetAttachedDocuments callback on first use.
        If (Me.GetAttachedDocumentsOperationCompleted Is Nothing) Then
            Me.GetAttachedDocumentsOperationCompleted = AddressOf Me.OnGetAttachedDocumentsOperationCompleted
        End If
        ' Posts the request. The array result reaches GetAttachedDocumentsCompleted.
        Me.InvokeAsync("GetAttachedDocuments", New Object() {strUserName, strPassword, intRecordID, intModuleID}, Me.GetAttachedDocumentsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetAttachedDocumentsOperationCompleted(ByVal arg As Object)
        ' Raises GetAttachedDocumentsCompleted only when something listens.
        If (Not (Me.GetAttachedDocumentsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetAttachedDocumentsCompleted(Me, New GetAttachedDocumentsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDocument", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SaveDocument(ByVal strUserName As String, ByVal strPassword As String, ByVal strFileReference As String, ByVal lngModule As Integer, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String) As String
        ' Ten values in order: credentials, strFileReference, two Integers, two Booleans, then
        ' file name, description and data. Booleans go as XML boolean text. The file content
        ' travels as a String inside the SOAP body, so the whole file sits in memory and in the
        ' request at once.
        Dim results() As Object = Me.Invoke("SaveDocument", New Object() {strUserName, strPassword, strFileReference, lngModule, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData})
        ' The service's reply string comes back in element zero.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginSaveDocument(ByVal strUserName As String, ByVal strPassword As String, ByVal strFileReference As String, ByVal lngModule As Integer, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin form carrying the same ten values, so the whole file string is held until the
        ' request is sent.
        Return Me.BeginInvoke("SaveDocument", New Object() {strUserName, strPassword, strFileReference, lngModule, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndSaveDocument(ByVal asyncResult As System.IAsyncResult) As String
        ' Waits for the upload started by BeginSaveDocument and returns the reply or throws its
        ' error.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub SaveDocumentAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strFileReference As String, ByVal lngModule As Integer, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String)
        ' Forwards all ten values and adds Nothing as userState.
        Me.SaveDocumentAsync(strUserName, strPassword, strFileReference, lngModule, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SaveDocumentAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strFileReference As String, ByVal lngModule As Integer, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String, ByVal userState As Object)
        ' Lazy creation of the SaveDocument completion delegate.
        If (Me.SaveDocumentOperationCompleted Is Nothing) Then
            Me.SaveDocumentOperationCompleted = AddressOf Me.OnSaveDocumentOperationCompleted
        End If
        ' Posts the upload asynchronously. Success or failure reaches SaveDocumentCompleted.
        Me.InvokeAsync("SaveDocument", New Object() {strUserName, strPassword, strFileReference, lngModule, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData}, Me.SaveDocumentOperationCompleted, userState)
    End Sub
    
    Private Sub OnSaveDocumentOperationCompleted(ByVal arg As Object)
        ' Does nothing when SaveDocumentCompleted has no handlers.
        If (Not (Me.SaveDocumentCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Raises SaveDocumentCompleted with the reply and status wrapped in typed arguments.
            RaiseEvent SaveDocumentCompleted(Me, New SaveDocumentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/SaveDocumentByRecordID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SaveDocumentByRecordID(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordID As String, ByVal lngModule As Integer, ByVal strEmailFrom As String, ByVal strEmailTo As String, ByVal strEmailCC As String, ByVal dtmEmailDate As Date, ByVal lngEmailPriority As Integer, ByVal fEmailAttachments As Boolean, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String) As String
        ' Sixteen values: credentials, strRecordID, lngModule, three e-mail address strings, the
        ' Date, the priority Integer, the attachments flag, the category Integer, two publish
        ' flags and the three file strings. dtmEmailDate is written as XML dateTime text. The
        ' positional array must track any change to the parameter list.
        Dim results() As Object = Me.Invoke("SaveDocumentByRecordID", New Object() {strUserName, strPassword, strRecordID, lngModule, strEmailFrom, strEmailTo, strEmailCC, dtmEmailDate, lngEmailPriority, fEmailAttachments, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData})
        ' Reply string from element zero.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginSaveDocumentByRecordID(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordID As String, ByVal lngModule As Integer, ByVal strEmailFrom As String, ByVal strEmailTo As String, ByVal strEmailCC As String, ByVal dtmEmailDate As Date, ByVal lngEmailPriority As Integer, ByVal fEmailAttachments As Boolean, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Begin form with all sixteen values in the same order as the blocking call.
        Return Me.BeginInvoke("SaveDocumentByRecordID", New Object() {strUserName, strPassword, strRecordID, lngModule, strEmailFrom, strEmailTo, strEmailCC, dtmEmailDate, lngEmailPriority, fEmailAttachments, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndSaveDocumentByRecordID(ByVal asyncResult As System.IAsyncResult) As String
        ' Completes BeginSaveDocumentByRecordID, returning the reply or throwing the stored error.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub SaveDocumentByRecordIDAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordID As String, ByVal lngModule As Integer, ByVal strEmailFrom As String, ByVal strEmailTo As String, ByVal strEmailCC As String, ByVal dtmEmailDate As Date, ByVal lngEmailPriority As Integer, ByVal fEmailAttachments As Boolean, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String)
        ' Forwards the sixteen values and supplies Nothing as userState.
        Me.SaveDocumentByRecordIDAsync(strUserName, strPassword, strRecordID, lngModule, strEmailFrom, strEmailTo, strEmailCC, dtmEmailDate, lngEmailPriority, fEmailAttachments, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SaveDocumentByRecordIDAsync(ByVal strUserName As String, ByVal strPassword As String, ByVal strRecordID As String, ByVal lngModule As Integer, ByVal strEmailFrom As String, ByVal strEmailTo As String, ByVal strEmailCC As String, ByVal dtmEmailDate As Date, ByVal lngEmailPriority As Integer, ByVal fEmailAttachments As Boolean, ByVal lngDocumentCategory As Integer, ByVal fPublishToClient As Boolean, ByVal fPublishToAgent As Boolean, ByVal strFileName As String, ByVal strFileDescription As String, ByVal strFileData As String, ByVal userState As Object)
        ' Creates the SaveDocumentByRecordID callback on first use.
        If (Me.SaveDocumentByRecordIDOperationCompleted Is Nothing) Then
            Me.SaveDocumentByRecordIDOperationCompleted = AddressOf Me.OnSaveDocumentByRecordIDOperationCompleted
        End If
        ' Posts the sixteen-value request. The outcome reaches SaveDocumentByRecordIDCompleted.
        Me.InvokeAsync("SaveDocumentByRecordID", New Object() {strUserName, strPassword, strRecordID, lngModule, strEmailFrom, strEmailTo, strEmailCC, dtmEmailDate, lngEmailPriority, fEmailAttachments, lngDocumentCategory, fPublishToClient, fPublishToAgent, strFileName, strFileDescription, strFileData}, Me.SaveDocumentByRecordIDOperationCompleted, userState)
    End Sub
    
    Private Sub OnSaveDocumentByRecordIDOperationCompleted(ByVal arg As Object)
        ' Ignores the completion when no handler is attached.
        If (Not (Me.SaveDocumentByRecordIDCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Raises the event with the results array, error, cancel flag and user state.
            RaiseEvent SaveDocumentByRecordIDCompleted(Me, New SaveDocumentByRecordIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Shadows hides the base method with one that simply forwards to it. The call cancels the
        ' pending event-based call registered under userState, and that call's Completed event
        ' then reports Cancelled. Synchronous and Begin/End calls are not tracked by userState.
        MyBase.CancelAsync(userState)
    End Sub
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub MergeEmailCompletedEventHandler(ByVal sender As Object, ByVal e As MergeEmailCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub ShowMergeTemplatesCompletedEventHandler(ByVal sender As Object, ByVal e As ShowMergeTemplatesCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub ShowModulesCompletedEventHandler(ByVal sender As Object, ByVal e As ShowModulesCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub ShowCountryCompletedEventHandler(ByVal sender As Object, ByVal e As ShowCountryCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub ShowStatusCompletedEventHandler(ByVal sender As Object, ByVal e As ShowStatusCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub RecordSearchCompletedEventHandler(ByVal sender As Object, ByVal e As RecordSearchCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub RecordSearchV2CompletedEventHandler(ByVal sender As Object, ByVal e As RecordSearchV2CompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub ShowCurrentRecordCompletedEventHandler(ByVal sender As Object, ByVal e As ShowCurrentRecordCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub ShowDocumentCategoryCompletedEventHandler(ByVal sender As Object, ByVal e As ShowDocumentCategoryCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub GetEmailRecipientsCompletedEventHandler(ByVal sender As Object, ByVal e As GetEmailRecipientsCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub GetAttachedDocumentsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAttachedDocumentsCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub SaveDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As SaveDocumentCompletedEventArgs)

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.6.1055.0")>  _
Public Delegate Sub SaveDocumentByRecordIDCompletedEventHandler(ByVal sender As Object, ByVal e As SaveDocumentByRecordIDCompletedEventArgs)

''' <summary>
''' Client for the service that ThisAddIn.Login uses: a login, then the address that later calls
''' go to.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="ServiceClientSoap", [Namespace]:="http://tempuri.org/")>  _
Public Class ServiceClient
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Login", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub Login(ByVal strUserName As String, ByVal strPassword As String)
        ' Sends the two credentials and discards the reply, since the operation returns nothing,
        ' so any failure the service reports comes back as an exception. The class assigns no Url
        ' itself, so callers must set one before calling.
        Me.Invoke("Login", New Object() {strUserName, strPassword})
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSASQLServerURL", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetSASQLServerURL() As String
        ' New Object(-1) {} builds a zero-length array, because -1 is the upper bound, matching an
        ' operation that takes no parameters.
        Dim results() As Object = Me.Invoke("GetSASQLServerURL", New Object(-1) {})
        ' The URL string is element zero of the results, and it is Nothing if the reply carried no
        ' value.
        Return CType(results(0),String)
    End Function
End Class

