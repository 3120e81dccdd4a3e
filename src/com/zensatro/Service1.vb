' Client proxy for a SOAP web service that reads, searches, inserts and updates contest records
' and calls a lock operation, built on SoapHttpClientProtocol. Each remote operation has a
' blocking method that calls Invoke and casts the first result, plus a pair of Async overloads
' that call InvokeAsync with a cached callback. That callback turns the base class's
' InvokeCompletedEventArgs into per-operation event args and raises the matching Completed event,
' so handlers must be attached before the call finishes. The constructor, Url and
' UseDefaultCredentials share one flag that decides whether a later URL change may turn default
' credentials back off.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace com.zensatro
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.18408"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="Service1Soap", [Namespace]:="http://zensatro.com/")>  _
    Public Class Service1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callbacks, one per operation, each created on the first Async call for that
        ''' operation and reused by every later call, so no new delegate is allocated per request.
        ''' </summary>
        Private GetAllContestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetLastsContestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContestSearchOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContestTop20OperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContestTodayOperationCompleted As System.Threading.SendOrPostCallback
        
        Private LockSystemOperationCompleted As System.Threading.SendOrPostCallback
        
        Private GetContestByMonthOperationCompleted As System.Threading.SendOrPostCallback
        
        Private InsertContestOperationCompleted As System.Threading.SendOrPostCallback
        
        Private UpadateContestOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' False only when the constructor turned on default credentials by itself for a local URL;
        ''' the UseDefaultCredentials setter sets it True, and a non-local start URL sets it True at
        ''' once.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        Public Sub New()
            MyBase.New
            ' Me.Url goes through the shadowing Url property below, not straight to the base
            ' class, so its credential rule runs here too.
            Me.Url = My.MySettings.Default.CapaNegocio_com_zensatro_Service1
            ' A service on the local host at port 1024 or higher gets default credentials
            ' automatically, and the flag records that this was not the caller's choice. For any
            ' other URL the flag is marked explicit, so later Url changes never touch the
            ' credential setting.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows the base Url so that leaving a local service can undo the automatic
        ''' default-credentials choice made in the constructor.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' All three conditions must hold: the current URL is local, credentials were
                ' turned on automatically, and the new URL is not local. Example: built against
                ' the local host on port 8080, then pointed at a remote host,
                ' UseDefaultCredentials drops to False; if the caller had set it, the setting is
                ' kept.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes MyBase.UseDefaultCredentials directly; the shadowing setter would
                    ' also mark the flag explicit and stop this rule from applying again.
                    MyBase.UseDefaultCredentials = false
                End If
                ' The new value is stored only after the check, because the check reads the old
                ' URL from MyBase.Url.
                MyBase.Url = value
            End Set
        End Property
        
        Public Shadows Property UseDefaultCredentials() As Boolean
            Get
                Return MyBase.UseDefaultCredentials
            End Get
            Set
                ' Any assignment, even one repeating the current value, marks the choice as
                ' explicit, so the Url setter will not change it afterwards.
                MyBase.UseDefaultCredentials = value
                Me.useDefaultCredentialsSetExplicitly = true
            End Set
        End Property
        
        ''' <summary>
        ''' Completed events are raised from the completion callbacks; a call with no handler
        ''' attached when it finishes has its result dropped.
        ''' </summary>
        Public Event GetAllContestCompleted As GetAllContestCompletedEventHandler
        
        Public Event GetLastsContestCompleted As GetLastsContestCompletedEventHandler
        
        Public Event GetContestCompleted As GetContestCompletedEventHandler
        
        Public Event GetContestSearchCompleted As GetContestSearchCompletedEventHandler
        
        Public Event GetContestTop20Completed As GetContestTop20CompletedEventHandler
        
        Public Event GetContestTodayCompleted As GetContestTodayCompletedEventHandler
        
        Public Event LockSystemCompleted As LockSystemCompletedEventHandler
        
        Public Event GetContestByMonthCompleted As GetContestByMonthCompletedEventHandler
        
        Public Event InsertContestCompleted As InsertContestCompletedEventHandler
        
        Public Event UpadateContestCompleted As UpadateContestCompletedEventHandler
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/GetAllContest", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAllContest() As System.Xml.XmlNode
            ' New Object(-1) {} is a zero-length argument array, because this operation takes no
            ' parameters.
            Dim results() As Object = Me.Invoke("GetAllContest", New Object(-1) {})
            ' Invoke returns the response values as an array; element 0 is the operation's return
            ' value, an XML node.
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        ''' <summary>
        ''' Overload without state passes Nothing as userState, so the call cannot be told apart
        ''' from others or cancelled one by one.
        ''' </summary>
        Public Overloads Sub GetAllContestAsync()
            Me.GetAllContestAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetAllContestAsync(ByVal userState As Object)
            ' Lazy creation of the cached callback; the check only avoids creating the delegate
            ' again.
            If (Me.GetAllContestOperationCompleted Is Nothing) Then
                Me.GetAllContestOperationCompleted = AddressOf Me.OnGetAllContestOperationCompleted
            End If
            ' userState comes back unchanged in the event args and is the key CancelAsync uses to
            ' find this call.
            Me.InvokeAsync("GetAllContest", New Object(-1) {}, Me.GetAllContestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAllContestOperationCompleted(ByVal arg As Object)
            ' Reads the event's backing delegate field; with no subscribers nothing is built or
            ' raised.
            If (Not (Me.GetAllContestCompletedEvent) Is Nothing) Then
                ' The base class passes the completion data typed as Object, so it is cast to
                ' InvokeCompletedEventArgs before its fields are read.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The results array, the error, the cancellation flag and userState are all handed
                ' to the event args, so a failed or cancelled call still raises the event and
                ' carries its Error.
                RaiseEvent GetAllContestCompleted(Me, New GetAllContestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/GetLastsContest", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetLastsContest() As System.Xml.XmlNode
            ' Same call shape as GetAllContest: no arguments and one XML node back.
            Dim results() As Object = Me.Invoke("GetLastsContest", New Object(-1) {})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetLastsContestAsync()
            Me.GetLastsContestAsync(Nothing)
        End Sub
        
        Public Overloads Sub GetLastsContestAsync(ByVal userState As Object)
            If (Me.GetLastsContestOperationCompleted Is Nothing) Then
                Me.GetLastsContestOperationCompleted = AddressOf Me.OnGetLastsContestOperationCompleted
            End If
            Me.InvokeAsync("GetLastsContest", New Object(-1) {}, Me.GetLastsContestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetLastsContestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetLastsContestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetLastsContestCompleted(Me, New GetLastsContestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/GetContest", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContest(ByVal Id As String) As System.Xml.XmlNode
            ' Values in the argument array are matched by position to the operation's parameters,
            ' so their order must follow the method signature.
            Dim results() As Object = Me.Invoke("GetContest", New Object() {Id})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetContestAsync(ByVal Id As String)
            Me.GetContestAsync(Id, Nothing)
        End Sub
        
        Public Overloads Sub GetContestAsync(ByVal Id As String, ByVal userState As Object)
            If (Me.GetContestOperationCompleted Is Nothing) Then
                Me.GetContestOperationCompleted = AddressOf Me.OnGetContestOperationCompleted
            End If
            ' Id travels in the same one-element array as in the blocking call; only the callback
            ' and userState are added.
            Me.InvokeAsync("GetContest", New Object() {Id}, Me.GetContestOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContestOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Same wrapping as the other handlers, with the result held in a
                ' GetContestCompletedEventArgs.
                RaiseEvent GetContestCompleted(Me, New GetContestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/GetContestSearch", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContestSearch(ByVal Search As String) As System.Xml.XmlNode
            ' The search text is sent as given; this method does no trimming or checks for empty
            ' input.
            Dim results() As Object = Me.Invoke("GetContestSearch", New Object() {Search})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetContestSearchAsync(ByVal Search As String)
            Me.GetContestSearchAsync(Search, Nothing)
        End Sub
        
        Public Overloads Sub GetContestSearchAsync(ByVal Search As String, ByVal userState As Object)
            If (Me.GetContestSearchOperationCompleted Is Nothing) Then
                Me.GetContestSearchOperationCompleted = AddressOf Me.OnGetContestSearchOperationCompleted
            End If
            Me.InvokeAsync("GetContestSearch", New Object() {Search}, Me.GetContestSearchOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContestSearchOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContestSearchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContestSearchCompleted(Me, New GetContestSearchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Opcion is an Integer and is boxed into the Object array; it is sent as a number, not as
        ''' text.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/GetContestTop20", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContestTop20(ByVal Codigo As String, ByVal Opcion As Integer) As System.Xml.XmlNode
            ' Arguments go in order Codigo then Opcion; swapping them would fail or send the wrong
            ' values.
            Dim results() As Object = Me.Invoke("GetContestTop20", New Object() {Codigo, Opcion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetContestTop20Async(ByVal Codigo As String, ByVal Opcion As Integer)
            Me.GetContestTop20Async(Codigo, Opcion, Nothing)
        End Sub
        
        Public Overloads Sub GetContestTop20Async(ByVal Codigo As String, ByVal Opcion As Integer, ByVal userState As Object)
            If (Me.GetContestTop20OperationCompleted Is Nothing) Then
                Me.GetContestTop20OperationCompleted = AddressOf Me.OnGetContestTop20OperationCompleted
            End If
            Me.InvokeAsync("GetContestTop20", New Object() {Codigo, Opcion}, Me.GetContestTop20OperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContestTop20OperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContestTop20CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContestTop20Completed(Me, New GetContestTop20CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Fecha is a Date, so the XML serializer formats it as a date value, unlike
        ''' GetContestByMonth, which takes its month as a string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/GetContestToday", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContestToday(ByVal Fecha As Date, ByVal Codigo As String, ByVal Opcion As Integer) As System.Xml.XmlNode
            ' Three positional arguments in signature order: Fecha, Codigo, Opcion.
            Dim results() As Object = Me.Invoke("GetContestToday", New Object() {Fecha, Codigo, Opcion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetContestTodayAsync(ByVal Fecha As Date, ByVal Codigo As String, ByVal Opcion As Integer)
            Me.GetContestTodayAsync(Fecha, Codigo, Opcion, Nothing)
        End Sub
        
        Public Overloads Sub GetContestTodayAsync(ByVal Fecha As Date, ByVal Codigo As String, ByVal Opcion As Integer, ByVal userState As Object)
            If (Me.GetContestTodayOperationCompleted Is Nothing) Then
                Me.GetContestTodayOperationCompleted = AddressOf Me.OnGetContestTodayOperationCompleted
            End If
            Me.InvokeAsync("GetContestToday", New Object() {Fecha, Codigo, Opcion}, Me.GetContestTodayOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContestTodayOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContestTodayCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContestTodayCompleted(Me, New GetContestTodayCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/LockSystem", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LockSystem(ByVal Nit As String) As Integer
            Dim results() As Object = Me.Invoke("LockSystem", New Object() {Nit})
            ' CType unboxes element 0 into an Integer; a Nothing there would give 0, not an error.
            Return CType(results(0),Integer)
        End Function
        
        Public Overloads Sub LockSystemAsync(ByVal Nit As String)
            Me.LockSystemAsync(Nit, Nothing)
        End Sub
        
        Public Overloads Sub LockSystemAsync(ByVal Nit As String, ByVal userState As Object)
            If (Me.LockSystemOperationCompleted Is Nothing) Then
                Me.LockSystemOperationCompleted = AddressOf Me.OnLockSystemOperationCompleted
            End If
            ' The same InvokeAsync pattern, with Nit as the only argument.
            Me.InvokeAsync("LockSystem", New Object() {Nit}, Me.LockSystemOperationCompleted, userState)
        End Sub
        
        Private Sub OnLockSystemOperationCompleted(ByVal arg As Object)
            If (Not (Me.LockSystemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LockSystemCompleted(Me, New LockSystemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/GetContestByMonth", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContestByMonth(ByVal Mes As String, ByVal Codigo As String, ByVal Opcion As Integer) As System.Xml.XmlNode
            ' Mes is passed as a string; its format is not checked here.
            Dim results() As Object = Me.Invoke("GetContestByMonth", New Object() {Mes, Codigo, Opcion})
            Return CType(results(0),System.Xml.XmlNode)
        End Function
        
        Public Overloads Sub GetContestByMonthAsync(ByVal Mes As String, ByVal Codigo As String, ByVal Opcion As Integer)
            Me.GetContestByMonthAsync(Mes, Codigo, Opcion, Nothing)
        End Sub
        
        Public Overloads Sub GetContestByMonthAsync(ByVal Mes As String, ByVal Codigo As String, ByVal Opcion As Integer, ByVal userState As Object)
            If (Me.GetContestByMonthOperationCompleted Is Nothing) Then
                Me.GetContestByMonthOperationCompleted = AddressOf Me.OnGetContestByMonthOperationCompleted
            End If
            Me.InvokeAsync("GetContestByMonth", New Object() {Mes, Codigo, Opcion}, Me.GetContestByMonthOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetContestByMonthOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetContestByMonthCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetContestByMonthCompleted(Me, New GetContestByMonthCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation has no return value, so the method is a Sub and the response array from
        ''' Invoke is discarded.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/InsertContest", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub InsertContest(ByVal Sponsor As String, ByVal Title As String, ByVal Description As String, ByVal Prize As String, ByVal Information As String, ByVal ValidIn As String, ByVal Country As String, ByVal FinalDate As String, ByVal UploadedDate As String, ByVal UploadedBy As String, ByVal Image As String, ByVal Category As String)
            ' The twelve values are sent in signature order; adding or moving a parameter means
            ' changing the signature, this array and both Async overloads together.
            Me.Invoke("InsertContest", New Object() {Sponsor, Title, Description, Prize, Information, ValidIn, Country, FinalDate, UploadedDate, UploadedBy, Image, Category})
        End Sub
        
        Public Overloads Sub InsertContestAsync(ByVal Sponsor As String, ByVal Title As String, ByVal Description As String, ByVal Prize As String, ByVal Information As String, ByVal ValidIn As String, ByVal Country As String, ByVal FinalDate As String, ByVal UploadedDate As String, ByVal UploadedBy As String, ByVal Image As String, ByVal Category As String)
            Me.InsertContestAsync(Sponsor, Title, Description, Prize, Information, ValidIn, Country, FinalDate, UploadedDate, UploadedBy, Image, Category, Nothing)
        End Sub
        
        Public Overloads Sub InsertContestAsync(ByVal Sponsor As String, ByVal Title As String, ByVal Description As String, ByVal Prize As String, ByVal Information As String, ByVal ValidIn As String, ByVal Country As String, ByVal FinalDate As String, ByVal UploadedDate As String, ByVal UploadedBy As String, ByVal Image As String, ByVal Category As String, ByVal userState As Object)
            If (Me.InsertContestOperationCompleted Is Nothing) Then
                Me.InsertContestOperationCompleted = AddressOf Me.OnInsertContestOperationCompleted
            End If
            ' The argument list must match the one in InsertContest exactly, since both calls use
            ' the same operation.
            Me.InvokeAsync("InsertContest", New Object() {Sponsor, Title, Description, Prize, Information, ValidIn, Country, FinalDate, UploadedDate, UploadedBy, Image, Category}, Me.InsertContestOperationCompleted, userState)
        End Sub
        
        Private Sub OnInsertContestOperationCompleted(ByVal arg As Object)
            If (Not (Me.InsertContestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no result to carry, the event uses plain AsyncCompletedEventArgs holding
                ' only the error, the cancellation flag and userState.
                RaiseEvent InsertContestCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Id is an Integer placed first, and the two dates are typed Date, unlike InsertContest;
        ''' there is no UploadedBy parameter.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://zensatro.com/UpadateContest", RequestNamespace:="http://zensatro.com/", ResponseNamespace:="http://zensatro.com/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpadateContest(ByVal Id As Integer, ByVal Sponsor As String, ByVal Title As String, ByVal Description As String, ByVal Prize As String, ByVal Information As String, ByVal ValidIn As String, ByVal Country As String, ByVal FinalDate As Date, ByVal UploadedDate As Date, ByVal Image As String, ByVal Category As String)
            ' Id goes first in the array, ahead of the same fields InsertContest sends, less
            ' UploadedBy.
            Me.Invoke("UpadateContest", New Object() {Id, Sponsor, Title, Description, Prize, Information, ValidIn, Country, FinalDate, UploadedDate, Image, Category})
        End Sub
        
        Public Overloads Sub UpadateContestAsync(ByVal Id As Integer, ByVal Sponsor As String, ByVal Title As String, ByVal Description As String, ByVal Prize As String, ByVal Information As String, ByVal ValidIn As String, ByVal Country As String, ByVal FinalDate As Date, ByVal UploadedDate As Date, ByVal Image As String, ByVal Category As String)
            Me.UpadateContestAsync(Id, Sponsor, Title, Description, Prize, Information, ValidIn, Country, FinalDate, UploadedDate, Image, Category, Nothing)
        End Sub
        
        Public Overloads Sub UpadateContestAsync(ByVal Id As Integer, ByVal Sponsor As String, ByVal Title As String, ByVal Description As String, ByVal Prize As String, ByVal Information As String, ByVal ValidIn As String, ByVal Country As String, ByVal FinalDate As Date, ByVal UploadedDate As Date, ByVal Image As String, ByVal Category As String, ByVal userState As Object)
            If (Me.UpadateContestOperationCompleted Is Nothing) Then
                Me.UpadateContestOperationCompleted = AddressOf Me.OnUpadateContestOperationCompleted
            End If
            ' The same twelve values in the same order as the blocking call, plus the cached
            ' callback and userState.
            Me.InvokeAsync("UpadateContest", New Object() {Id, Sponsor, Title, Description, Prize, Information, ValidIn, Country, FinalDate, UploadedDate, Image, Category}, Me.UpadateContestOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpadateContestOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpadateContestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Like InsertContest, completion reports only error, cancellation and userState,
                ' with no result.
                RaiseEvent UpadateContestCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Forwards to the base class, which cancels the pending call started with this same
        ''' userState; its Completed event then reports Cancelled.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether a URL points to a service on the local host at a non-privileged port;
        ''' both the constructor and the Url setter use it for the credential rule.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing or an empty string counts as not local, so the Url setter can take an empty
            ' base URL without building a Uri.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' New Uri throws on a relative or malformed string, and that error reaches the caller
            ' of the constructor or the Url setter.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both conditions are required: the local host on port 8080 returns True, the local
            ' host on port 80 returns False, and a remote host returns False on any port. The host
            ' name is compared ignoring case.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
