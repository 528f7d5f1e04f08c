' A SOAP client proxy for a remote booking and rate service. Each remote operation has a blocking
' method, a pair of asynchronous overloads, a private callback and a public completion event.
' Every call sends the object in AccessHeaderValue as a SOAP header, so callers must set it before
' making any call. The endpoint comes from application settings when the proxy is constructed. The
' Url and UseDefaultCredentials overrides share a flag so that default Windows credentials are
' used for a local development endpoint and dropped once the proxy is pointed somewhere else.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace de.lanlavik.pmsif
    
    ''' <summary>
    ''' These attributes bind the proxy to a document/literal SOAP binding. The XmlInclude entries
    ''' register Rate, Night, Channel and Address with the XmlSerializer. That lets those types be
    ''' written and read even where a member's declared type is a different, more general type. If a
    ''' new subtype appears in the service contract, it needs its own XmlInclude here, or
    ''' serialization of that subtype fails at run time.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="LANLAVIK PMS-Interface Version 2.0Soap", [Namespace]:="http://www.lanlavik.de/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Rate)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Night)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Channel)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(Address))>  _
    Public Class DIRS21PMSInterfaceVersion20
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Backing store for the header that the SoapHeader attributes on each operation name by
        ''' the string "AccessHeaderValue". The string must keep matching the property name, or
        ''' header lookup fails when the proxy first reflects over its methods.
        ''' </summary>
        Private accessHeaderValueField As AccessHeader
        
        ''' <summary>
        ''' Each operation has one completion delegate. It starts as Nothing and is created on the
        ''' first asynchronous call to that operation, then reused for every later call on this
        ''' proxy instance.
        ''' </summary>
        Private CommitBookingsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private CommitBookingsWithStatusOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReadBookingOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReadBookingsInDateSpanOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReadPendingBookingsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ResetReadBookingsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReadRatesOperationCompleted As System.Threading.SendOrPostCallback
        
        Private ReadRoomsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private WriteDayRateDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private WriteDateSpanRateDetailsOperationCompleted As System.Threading.SendOrPostCallback
        
        Private WriteDateSpanRateDetailsExtendedOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' Records whether a caller set UseDefaultCredentials through the property. The Url setter
        ''' uses this flag to decide whether it may silently turn default credentials off again.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean
        
        '''<remarks/>
        Public Sub New()
            ' The base constructor must run before Url is assigned, because the Url setter below
            ' reads MyBase.Url and MyBase.UseDefaultCredentials.
            MyBase.New
            ' Assigning through the shadowed Url property runs its credential check. At this point
            ' the base URL is still empty, so IsLocalFileSystemWebService returns False for the
            ' old value and nothing changes.
            Me.Url = Global.TorriVel.My.MySettings.Default.TorriVel_de_lanlavik_pmsif_LANLAVIK_x0020_PMS_Interface_x0020_Version_x0020_2_0
            ' A local endpoint, meaning host localhost on port 1024 or higher, gets the current
            ' user's Windows credentials. The flag is left False so that a later move to a remote
            ' URL can undo this automatic choice.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For a non-local endpoint the flag is set True even though no credentials were
                ' changed. That stops the Url setter from ever resetting UseDefaultCredentials for
                ' this instance.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub
        
        ''' <summary>
        ''' Callers set this before invoking any operation. Because it is a plain field, the value
        ''' persists across calls, and concurrent calls on one proxy share the same header object.
        ''' </summary>
        Public Property AccessHeaderValue() As AccessHeader
            Get
                Return Me.accessHeaderValueField
            End Get
            Set
                Me.accessHeaderValueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base Url so that switching endpoints can adjust credentials. The adjustment
        ''' only takes effect when the proxy is used through this type; code that holds it as a
        ''' SoapHttpClientProtocol sets the base Url directly and skips the check.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                ' Default credentials are turned off only when all three conditions hold. The old
                ' URL was local, for example localhost on port 8080. Nobody set credentials
                ' explicitly. The new URL is not local, for example a remote host. Moving from one
                ' local port to another keeps the credentials.
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    MyBase.UseDefaultCredentials = false
                End If
                ' The base URL is assigned after the check because the check has to read the old
                ' value.
                MyBase.Url = value
            End Set
        End Property
        
        ''' <summary>
        ''' Shadows the base property so that any explicit assignment, True or False, is remembered.
        ''' Once set this way, the Url setter never overrides the caller's choice.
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
        
        '''<remarks/>
        Public Event CommitBookingsCompleted As CommitBookingsCompletedEventHandler
        
        '''<remarks/>
        Public Event CommitBookingsWithStatusCompleted As CommitBookingsWithStatusCompletedEventHandler
        
        '''<remarks/>
        Public Event ReadBookingCompleted As ReadBookingCompletedEventHandler
        
        '''<remarks/>
        Public Event ReadBookingsInDateSpanCompleted As ReadBookingsInDateSpanCompletedEventHandler
        
        '''<remarks/>
        Public Event ReadPendingBookingsCompleted As ReadPendingBookingsCompletedEventHandler
        
        '''<remarks/>
        Public Event ResetReadBookingsCompleted As ResetReadBookingsCompletedEventHandler
        
        '''<remarks/>
        Public Event ReadRatesCompleted As ReadRatesCompletedEventHandler
        
        '''<remarks/>
        Public Event ReadRoomsCompleted As ReadRoomsCompletedEventHandler
        
        '''<remarks/>
        Public Event WriteDayRateDetailsCompleted As WriteDayRateDetailsCompletedEventHandler
        
        '''<remarks/>
        Public Event WriteDateSpanRateDetailsCompleted As WriteDateSpanRateDetailsCompletedEventHandler
        
        '''<remarks/>
        Public Event WriteDateSpanRateDetailsExtendedCompleted As WriteDateSpanRateDetailsExtendedCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/CommitBookings", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CommitBookings(ByVal reservationIds() As Integer) As Boolean
            ' Invoke serializes the arguments into the request element in array order, sends it
            ' synchronously and returns the response values. Element 0 holds the method's return
            ' value. A SOAP fault is raised as an exception rather than returned as False.
            Dim results() As Object = Me.Invoke("CommitBookings", New Object() {reservationIds})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CommitBookingsAsync(ByVal reservationIds() As Integer)
            Me.CommitBookingsAsync(reservationIds, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CommitBookingsAsync(ByVal reservationIds() As Integer, ByVal userState As Object)
            ' The callback is created lazily and cached, so repeated asynchronous calls do not
            ' allocate a new delegate each time.
            If (Me.CommitBookingsOperationCompleted Is Nothing) Then
                Me.CommitBookingsOperationCompleted = AddressOf Me.OnCommitBookingsOperationCompleted
            End If
            ' InvokeAsync returns at once. When the response or an error arrives, the cached
            ' callback is invoked with an InvokeCompletedEventArgs, and userState identifies this
            ' call to the handler and to CancelAsync.
            Me.InvokeAsync("CommitBookings", New Object() {reservationIds}, Me.CommitBookingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCommitBookingsOperationCompleted(ByVal arg As Object)
            ' CommitBookingsCompletedEvent is the hidden field Visual Basic creates for the event.
            ' Testing it skips building the event arguments when no handler is attached, so a
            ' completed call with no subscriber is simply dropped.
            If (Not (Me.CommitBookingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded unchanged. A failed or
                ' cancelled call still raises the event, and the handler has to check Error and
                ' Cancelled before reading the result.
                RaiseEvent CommitBookingsCompleted(Me, New CommitBookingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/CommitBookingsWithStatus", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CommitBookingsWithStatus(ByVal reservationIds() As Integer, ByVal status As Integer, ByVal bemerkung As String) As Boolean
            ' The object array must follow the parameter order of the signature. The wrapped
            ' request element is built in that order, and the element names come from the
            ' parameter names reservationIds, status and bemerkung. Renaming a parameter therefore
            ' changes the XML sent to the service.
            Dim results() As Object = Me.Invoke("CommitBookingsWithStatus", New Object() {reservationIds, status, bemerkung})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CommitBookingsWithStatusAsync(ByVal reservationIds() As Integer, ByVal status As Integer, ByVal bemerkung As String)
            ' A convenience overload that passes Nothing as userState. Only one call with a
            ' Nothing state can be cancelled or told apart at a time.
            Me.CommitBookingsWithStatusAsync(reservationIds, status, bemerkung, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CommitBookingsWithStatusAsync(ByVal reservationIds() As Integer, ByVal status As Integer, ByVal bemerkung As String, ByVal userState As Object)
            If (Me.CommitBookingsWithStatusOperationCompleted Is Nothing) Then
                Me.CommitBookingsWithStatusOperationCompleted = AddressOf Me.OnCommitBookingsWithStatusOperationCompleted
            End If
            ' Uses the same argument order as the blocking call, so a change to one must be
            ' mirrored in the other.
            Me.InvokeAsync("CommitBookingsWithStatus", New Object() {reservationIds, status, bemerkung}, Me.CommitBookingsWithStatusOperationCompleted, userState)
        End Sub
        
        Private Sub OnCommitBookingsWithStatusOperationCompleted(ByVal arg As Object)
            If (Not (Me.CommitBookingsWithStatusCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The event argument type for this operation wraps the results array, so its
                ' result is read from element 0 just as the blocking call reads it.
                RaiseEvent CommitBookingsWithStatusCompleted(Me, New CommitBookingsWithStatusCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/ReadBooking", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadBooking(ByVal reservationId As Integer) As Reservation
            ' A single reservation is returned as element 0. If the response carries no
            ' reservation element, the cast yields Nothing instead of throwing.
            Dim results() As Object = Me.Invoke("ReadBooking", New Object() {reservationId})
            Return CType(results(0),Reservation)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReadBookingAsync(ByVal reservationId As Integer)
            Me.ReadBookingAsync(reservationId, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReadBookingAsync(ByVal reservationId As Integer, ByVal userState As Object)
            If (Me.ReadBookingOperationCompleted Is Nothing) Then
                Me.ReadBookingOperationCompleted = AddressOf Me.OnReadBookingOperationCompleted
            End If
            ' The Integer reservationId is boxed into the argument array. The serializer writes it
            ' as a required element, so the value 0 is sent as a real value and cannot mean
            ' "none".
            Me.InvokeAsync("ReadBooking", New Object() {reservationId}, Me.ReadBookingOperationCompleted, userState)
        End Sub
        
        Private Sub OnReadBookingOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReadBookingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReadBookingCompleted(Me, New ReadBookingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/ReadBookingsInDateSpan", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadBookingsInDateSpan(ByVal minArrivalDate As Date, ByVal maxArrivalDate As Date) As Reservation()
            ' Both Date values are serialized with the XmlSerializer's standard date-time format.
            ' Their Kind (local, UTC or unspecified) affects how the time zone is written, so
            ' callers should pass values of a consistent Kind.
            Dim results() As Object = Me.Invoke("ReadBookingsInDateSpan", New Object() {minArrivalDate, maxArrivalDate})
            ' The response is cast to an array of Reservation. An absent array yields Nothing, so
            ' callers should handle Nothing as well as an empty array.
            Return CType(results(0),Reservation())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReadBookingsInDateSpanAsync(ByVal minArrivalDate As Date, ByVal maxArrivalDate As Date)
            Me.ReadBookingsInDateSpanAsync(minArrivalDate, maxArrivalDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReadBookingsInDateSpanAsync(ByVal minArrivalDate As Date, ByVal maxArrivalDate As Date, ByVal userState As Object)
            If (Me.ReadBookingsInDateSpanOperationCompleted Is Nothing) Then
                Me.ReadBookingsInDateSpanOperationCompleted = AddressOf Me.OnReadBookingsInDateSpanOperationCompleted
            End If
            ' Sends the same two dates as the blocking ReadBookingsInDateSpan call, in the same
            ' order.
            Me.InvokeAsync("ReadBookingsInDateSpan", New Object() {minArrivalDate, maxArrivalDate}, Me.ReadBookingsInDateSpanOperationCompleted, userState)
        End Sub
        
        Private Sub OnReadBookingsInDateSpanOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReadBookingsInDateSpanCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReadBookingsInDateSpanCompleted(Me, New ReadBookingsInDateSpanCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/ReadPendingBookings", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadPendingBookings(<System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)> ByVal commitAutomatically As System.Nullable(Of Boolean)) As Reservation()
            ' IsNullable makes a Nothing value go out as an element marked xsi:nil instead of
            ' being left out. The service therefore receives three distinct states: True, False
            ' and nil.
            Dim results() As Object = Me.Invoke("ReadPendingBookings", New Object() {commitAutomatically})
            Return CType(results(0),Reservation())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReadPendingBookingsAsync(ByVal commitAutomatically As System.Nullable(Of Boolean))
            Me.ReadPendingBookingsAsync(commitAutomatically, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReadPendingBookingsAsync(ByVal commitAutomatically As System.Nullable(Of Boolean), ByVal userState As Object)
            If (Me.ReadPendingBookingsOperationCompleted Is Nothing) Then
                Me.ReadPendingBookingsOperationCompleted = AddressOf Me.OnReadPendingBookingsOperationCompleted
            End If
            ' The nullable Boolean is boxed. A Nothing value becomes a null array element, which
            ' the serializer writes as nil because of the parameter's IsNullable setting.
            Me.InvokeAsync("ReadPendingBookings", New Object() {commitAutomatically}, Me.ReadPendingBookingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnReadPendingBookingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReadPendingBookingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Pending bookings reach the handler through the event argument type defined for
                ' this operation, built from the same results array.
                RaiseEvent ReadPendingBookingsCompleted(Me, New ReadPendingBookingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/ResetReadBookings", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ResetReadBookings(ByVal maxNumber As Integer)
            ' The operation returns nothing, so the response array from Invoke is discarded.
            ' Faults still surface as exceptions.
            Me.Invoke("ResetReadBookings", New Object() {maxNumber})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ResetReadBookingsAsync(ByVal maxNumber As Integer)
            Me.ResetReadBookingsAsync(maxNumber, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ResetReadBookingsAsync(ByVal maxNumber As Integer, ByVal userState As Object)
            If (Me.ResetReadBookingsOperationCompleted Is Nothing) Then
                Me.ResetReadBookingsOperationCompleted = AddressOf Me.OnResetReadBookingsOperationCompleted
            End If
            ' Passes maxNumber as the only request argument, the same as the synchronous
            ' ResetReadBookings call.
            Me.InvokeAsync("ResetReadBookings", New Object() {maxNumber}, Me.ResetReadBookingsOperationCompleted, userState)
        End Sub
        
        Private Sub OnResetReadBookingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ResetReadBookingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no return value there is no typed result to expose, so the plain
                ' AsyncCompletedEventArgs carries only the error, cancellation and user-state
                ' information.
                RaiseEvent ResetReadBookingsCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/ReadRates", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadRates() As RateInfo()
            ' New Object(-1) {} declares an array with upper bound -1, which is an empty array.
            ' The request wrapper element is sent with no child elements.
            Dim results() As Object = Me.Invoke("ReadRates", New Object(-1) {})
            ' Element 0 of the response is cast to an array of RateInfo. An empty or absent list
            ' may come back as Nothing.
            Return CType(results(0),RateInfo())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReadRatesAsync()
            Me.ReadRatesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReadRatesAsync(ByVal userState As Object)
            If (Me.ReadRatesOperationCompleted Is Nothing) Then
                Me.ReadRatesOperationCompleted = AddressOf Me.OnReadRatesOperationCompleted
            End If
            ' Sends the same empty argument array as the blocking ReadRates call.
            Me.InvokeAsync("ReadRates", New Object(-1) {}, Me.ReadRatesOperationCompleted, userState)
        End Sub
        
        Private Sub OnReadRatesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReadRatesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReadRatesCompleted(Me, New ReadRatesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/ReadRooms", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReadRooms() As Room()
            ' Like ReadRates, this operation takes no arguments, and its response element 0 is an
            ' array of Room.
            Dim results() As Object = Me.Invoke("ReadRooms", New Object(-1) {})
            Return CType(results(0),Room())
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReadRoomsAsync()
            Me.ReadRoomsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReadRoomsAsync(ByVal userState As Object)
            If (Me.ReadRoomsOperationCompleted Is Nothing) Then
                Me.ReadRoomsOperationCompleted = AddressOf Me.OnReadRoomsOperationCompleted
            End If
            ' The asynchronous form uses the same empty array and its own cached callback.
            Me.InvokeAsync("ReadRooms", New Object(-1) {}, Me.ReadRoomsOperationCompleted, userState)
        End Sub
        
        Private Sub OnReadRoomsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ReadRoomsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ReadRoomsCompleted(Me, New ReadRoomsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/WriteDayRateDetails", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WriteDayRateDetails(ByVal roomID As Integer, ByVal dayRateDetails() As DayRateDetail) As Boolean
            ' roomID and the detail array are sent in that order. A Nothing array is serialized as
            ' a missing element, not as an empty list.
            Dim results() As Object = Me.Invoke("WriteDayRateDetails", New Object() {roomID, dayRateDetails})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub WriteDayRateDetailsAsync(ByVal roomID As Integer, ByVal dayRateDetails() As DayRateDetail)
            Me.WriteDayRateDetailsAsync(roomID, dayRateDetails, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WriteDayRateDetailsAsync(ByVal roomID As Integer, ByVal dayRateDetails() As DayRateDetail, ByVal userState As Object)
            If (Me.WriteDayRateDetailsOperationCompleted Is Nothing) Then
                Me.WriteDayRateDetailsOperationCompleted = AddressOf Me.OnWriteDayRateDetailsOperationCompleted
            End If
            ' The arguments mirror WriteDayRateDetails exactly.
            Me.InvokeAsync("WriteDayRateDetails", New Object() {roomID, dayRateDetails}, Me.WriteDayRateDetailsOperationCompleted, userState)
        End Sub
        
        Private Sub OnWriteDayRateDetailsOperationCompleted(ByVal arg As Object)
            If (Not (Me.WriteDayRateDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WriteDayRateDetailsCompleted(Me, New WriteDayRateDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/WriteDateSpanRateDetails", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WriteDateSpanRateDetails(ByVal roomID As Integer, ByVal dateSpanRateDetails() As DateSpanRateDetail) As Boolean
            ' The Boolean result is read from element 0. As with the other write operations, a
            ' transport or SOAP failure throws instead of returning False.
            Dim results() As Object = Me.Invoke("WriteDateSpanRateDetails", New Object() {roomID, dateSpanRateDetails})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub WriteDateSpanRateDetailsAsync(ByVal roomID As Integer, ByVal dateSpanRateDetails() As DateSpanRateDetail)
            Me.WriteDateSpanRateDetailsAsync(roomID, dateSpanRateDetails, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WriteDateSpanRateDetailsAsync(ByVal roomID As Integer, ByVal dateSpanRateDetails() As DateSpanRateDetail, ByVal userState As Object)
            If (Me.WriteDateSpanRateDetailsOperationCompleted Is Nothing) Then
                Me.WriteDateSpanRateDetailsOperationCompleted = AddressOf Me.OnWriteDateSpanRateDetailsOperationCompleted
            End If
            ' The asynchronous form sends the same room and date-span details in the same order as
            ' the blocking call.
            Me.InvokeAsync("WriteDateSpanRateDetails", New Object() {roomID, dateSpanRateDetails}, Me.WriteDateSpanRateDetailsOperationCompleted, userState)
        End Sub
        
        Private Sub OnWriteDateSpanRateDetailsOperationCompleted(ByVal arg As Object)
            If (Not (Me.WriteDateSpanRateDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent WriteDateSpanRateDetailsCompleted(Me, New WriteDateSpanRateDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapHeaderAttribute("AccessHeaderValue"),  _
         System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.lanlavik.de/WriteDateSpanRateDetailsExtended", RequestNamespace:="http://www.lanlavik.de/", ResponseNamespace:="http://www.lanlavik.de/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function WriteDateSpanRateDetailsExtended(ByVal roomID As Integer, ByVal dayRateDetails() As DateSpanRateDetailExtended) As Boolean
            ' The array parameter keeps the name dayRateDetails even though its type is
            ' DateSpanRateDetailExtended. In the wrapped style that name becomes the XML element
            ' name, so it has to stay as it is to match the service contract.
            Dim results() As Object = Me.Invoke("WriteDateSpanRateDetailsExtended", New Object() {roomID, dayRateDetails})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub WriteDateSpanRateDetailsExtendedAsync(ByVal roomID As Integer, ByVal dayRateDetails() As DateSpanRateDetailExtended)
            Me.WriteDateSpanRateDetailsExtendedAsync(roomID, dayRateDetails, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WriteDateSpanRateDetailsExtendedAsync(ByVal roomID As Integer, ByVal dayRateDetails() As DateSpanRateDetailExtended, ByVal userState As Object)
            If (Me.WriteDateSpanRateDetailsExtendedOperationCompleted Is Nothing) Then
                Me.WriteDateSpanRateDetailsExtendedOperationCompleted = AddressOf Me.OnWriteDateSpanRateDetailsExtendedOperationCompleted
            End If
            ' The same parameter name, dayRateDetails, drives the element name on the asynchronous
            ' path.
            Me.InvokeAsync("WriteDateSpanRateDetailsExtended", New Object() {roomID, dayRateDetails}, Me.WriteDateSpanRateDetailsExtendedOperationCompleted, userState)
        End Sub
        
        Private Sub OnWriteDateSpanRateDetailsExtendedOperationCompleted(ByVal arg As Object)
            If (Not (Me.WriteDateSpanRateDetailsExtendedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with every other operation, the handler receives errors and cancellation
                ' through the event arguments rather than as thrown exceptions.
                RaiseEvent WriteDateSpanRateDetailsExtendedCompleted(Me, New WriteDateSpanRateDetailsExtendedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            ' Cancels the pending asynchronous call started with the same userState. Its
            ' completion event is then raised with Cancelled set. Calls started with a Nothing
            ' userState are matched under that same Nothing key.
            MyBase.CancelAsync(userState)
        End Sub
        
        ''' <summary>
        ''' Decides whether an endpoint counts as local: host localhost in any letter case, on port
        ''' 1024 or higher. For example, localhost on port 8080 is local, while localhost on port 80
        ''' or any other host is not.
        ''' </summary>
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                ' A Nothing URL, or the String.Empty instance itself, returns False before the Uri
                ' constructor is reached.
                Return false
            End If
            ' The Uri constructor throws UriFormatException for relative or malformed text. Such a
            ' URL makes the constructor or the Url setter fail instead of returning False.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' A URL with no explicit port gets the scheme's default, for example 80 for http,
            ' which is below 1024. So plain localhost without a port is treated as not local.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
End Namespace
