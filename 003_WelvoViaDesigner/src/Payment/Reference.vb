' Defines a SOAP client for a remote payment service, together with the XML-serialized types it
' sends and receives. A caller fills a PaymentInfo, which may hold a Product (with its Publisher)
' and an Account. The caller passes it to Payment.MakePayment, which blocks and returns a Results,
' or to MakePaymentAsync, which later raises MakePaymentCompleted with a
' MakePaymentCompletedEventArgs wrapping the same Results. The Payment client keeps one piece of
' state of its own: whether UseDefaultCredentials was set by the caller or chosen automatically
' because the service URL points at a local port. The Url setter consults that flag.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Payment

    ''' <summary>
    ''' Client proxy bound to the PaymentSoap binding; inheriting SoapHttpClientProtocol supplies
    ''' Invoke, InvokeAsync, CancelAsync, timeouts and credentials, while this class adds only the
    ''' URL/credential coupling and the MakePayment operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="PaymentSoap", [Namespace]:="http://welvoviaresults.solutioncenter/")>  _
    Public Class Payment
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Cached completion callback for MakePaymentAsync; it stays Nothing until the first
        ''' asynchronous call creates it, and later calls reuse the same delegate.
        ''' </summary>
        Private MakePaymentOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' True once UseDefaultCredentials has been chosen deliberately, either by the caller
        ''' through the property or by the constructor for a non-local URL; False only while the
        ''' constructor's automatic choice for a local URL is in force.
        ''' </summary>
        Private useDefaultCredentialsSetExplicitly As Boolean

        ''' <summary>
        ''' The endpoint comes from application settings, so changing the target service means
        ''' changing that setting or assigning Url afterwards.
        ''' </summary>
        Public Sub New()
            MyBase.New
            ' Assigning through Me.Url runs the shadowing setter below; at this point the base URL
            ' has not been set yet, so the setter's local-URL test on the old value is False and
            ' it only stores the value.
            Me.Url = Global.WelvoVia.Designer.My.MySettings.Default.FendaRix_Payment_Payment
            ' A local development endpoint gets the current Windows credentials automatically; the
            ' field is then reset to False because the Set accessor of UseDefaultCredentials has
            ' just marked it True, and this choice should count as automatic, not explicit.
            If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
                Me.UseDefaultCredentials = true
                Me.useDefaultCredentialsSetExplicitly = false
            Else
                ' For any non-local URL the credential setting is left at the base default and
                ' treated as explicit, so a later Url change never touches it.
                Me.useDefaultCredentialsSetExplicitly = true
            End If
        End Sub

        ''' <summary>
        ''' Shadows, not Overrides: the credential logic runs only when Url is set through a
        ''' variable typed as Payment; setting it through a SoapHttpClientProtocol or
        ''' WebClientProtocol reference goes straight to the base property.
        ''' </summary>
        Public Shadows Property Url() As String
            Get
                Return MyBase.Url
            End Get
            Set
                If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                            AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                            AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                    ' Writes to MyBase rather than Me so that the automatic switch-off does not
                    ' mark the setting as explicit.
                    MyBase.UseDefaultCredentials = false
                End If
                MyBase.Url = value
            End Set
        End Property

        ''' <summary>
        ''' Shadowed so that any assignment made through a Payment reference is remembered as
        ''' explicit and then survives later Url changes.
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

        ''' <summary>
        ''' Raised once for each finished MakePaymentAsync call, including calls that fail or are
        ''' cancelled; handlers read the outcome from the event arguments.
        ''' </summary>
        Public Event MakePaymentCompleted As MakePaymentCompletedEventHandler

        ''' <summary>
        ''' Document/literal, wrapped style: the request element is named MakePayment in the service
        ''' namespace and holds one PaymentInfo child, and the reply is unwrapped into a single
        ''' return value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://welvoviaresults.solutioncenter/MakePayment", RequestNamespace:="http://welvoviaresults.solutioncenter/", ResponseNamespace:="http://welvoviaresults.solutioncenter/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MakePayment(ByVal PaymentInfo As PaymentInfo) As Results
            ' Invoke serializes PaymentInfo with XmlSerializer, posts the SOAP request and blocks
            ' until the reply arrives; SOAP faults and transport errors surface as exceptions from
            ' this call.
            Dim results() As Object = Me.Invoke("MakePayment", New Object() {PaymentInfo})
            ' The first element of the returned array is the operation's return value; out
            ' parameters, if the operation had any, would follow it.
            Return CType(results(0),Results)
        End Function

        ''' <summary>
        ''' Convenience overload: with Nothing as the user state, only one such call can be
        ''' outstanding at a time, because the base class tracks pending calls by their user state.
        ''' </summary>
        Public Overloads Sub MakePaymentAsync(ByVal PaymentInfo As PaymentInfo)
            Me.MakePaymentAsync(PaymentInfo, Nothing)
        End Sub

        ''' <summary>
        ''' Starts the call without blocking. userState identifies this call in the completion event
        ''' and in CancelAsync, so concurrent calls need distinct states.
        ''' </summary>
        Public Overloads Sub MakePaymentAsync(ByVal PaymentInfo As PaymentInfo, ByVal userState As Object)
            If (Me.MakePaymentOperationCompleted Is Nothing) Then
                Me.MakePaymentOperationCompleted = AddressOf Me.OnMakePaymentOperationCompleted
            End If
            ' The base class performs the request in the background and then runs the cached
            ' callback through the synchronization context captured at this call, so on a UI
            ' thread the event handlers run on that thread.
            Me.InvokeAsync("MakePayment", New Object() {PaymentInfo}, Me.MakePaymentOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Translates the base class's generic completion data into the typed event arguments for
        ''' this operation.
        ''' </summary>
        Private Sub OnMakePaymentOperationCompleted(ByVal arg As Object)
            ' MakePaymentCompletedEvent is the compiler-provided backing delegate of the event;
            ' when no handler is attached, the result is dropped and the argument is never cast.
            If (Not (Me.MakePaymentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are passed through unchanged; whether
                ' the call succeeded is only checked later, when a handler reads Result.
                RaiseEvent MakePaymentCompleted(Me, New MakePaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Cancels the pending asynchronous call whose userState equals the one given here; a
        ''' cancelled call still raises MakePaymentCompleted, with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing and an empty reference mean no URL yet, which counts as not local; this path
            ' covers the first assignment made in the constructor.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' System.Uri throws UriFormatException for text that is not an absolute URI, so
            ' assigning such a value to Url fails here before the base URL changes.
            Dim wsUri As System.Uri = New System.Uri(url)
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class

    ''' <summary>
    ''' Request payload for MakePayment; XmlSerializer writes each public read/write property as an
    ''' element in the service namespace, and an unset reference property is left out rather than
    ''' written as an empty element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://welvoviaresults.solutioncenter/")>  _
    Public Class PaymentInfo

        ''' <summary>
        ''' Each private field only backs the public property of the same name; XmlSerializer reads
        ''' and writes the properties, while SerializableAttribute lets binary serialization copy
        ''' these fields directly.
        ''' </summary>
        Private couponCodeField As String

        Private resellerNameField As String

        Private receiptEmailAddressField As String

        ''' <summary>
        ''' The four Decimal amounts default to 0 when not assigned and are always serialized. No
        ''' property here computes one amount from the others, so the caller supplies every figure.
        ''' </summary>
        Private totalField As Decimal

        Private discountField As Decimal

        Private taxField As Decimal

        Private amountField As Decimal

        ''' <summary>
        ''' Quantity defaults to 0 if never set and is sent as an int element.
        ''' </summary>
        Private quantityField As Integer

        Private transactionIdField As String

        ''' <summary>
        ''' Nested objects are serialized in full as child elements, so a Product's Publisher
        ''' travels inside the same request.
        ''' </summary>
        Private productField As Product

        Private accountField As Account

        ''' <summary>
        ''' A Guid field that is never assigned holds Guid.Empty, which is still serialized as an
        ''' all-zero value rather than being omitted.
        ''' </summary>
        Private cRMTransactionIdField As System.Guid

        Private firstNameField As String

        Private lastNameField As String

        Private addressField As String

        Private address2Field As String

        Private cityField As String

        Private stateField As String

        Private postalCodeField As String

        Private countryField As String

        ''' <summary>
        ''' Card details are plain strings, so their format (digits, expiry layout) is not checked
        ''' on this side before sending.
        ''' </summary>
        Private cCTypeField As String

        Private cCNumberField As String

        Private cCSecurityCodeField As String

        Private cCExpField As String

        Public Property CouponCode() As String
            Get
                Return Me.couponCodeField
            End Get
            Set
                Me.couponCodeField = value
            End Set
        End Property

        Public Property ResellerName() As String
            Get
                Return Me.resellerNameField
            End Get
            Set
                Me.resellerNameField = value
            End Set
        End Property

        Public Property ReceiptEmailAddress() As String
            Get
                Return Me.receiptEmailAddressField
            End Get
            Set
                Me.receiptEmailAddressField = value
            End Set
        End Property

        Public Property Total() As Decimal
            Get
                Return Me.totalField
            End Get
            Set
                Me.totalField = value
            End Set
        End Property

        Public Property Discount() As Decimal
            Get
                Return Me.discountField
            End Get
            Set
                Me.discountField = value
            End Set
        End Property

        Public Property Tax() As Decimal
            Get
                Return Me.taxField
            End Get
            Set
                Me.taxField = value
            End Set
        End Property

        Public Property Amount() As Decimal
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property

        Public Property Quantity() As Integer
            Get
                Return Me.quantityField
            End Get
            Set
                Me.quantityField = value
            End Set
        End Property

        Public Property TransactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the same Product instance that was assigned, not a copy, so later changes to
        ''' that object are visible here until the request is serialized.
        ''' </summary>
        Public Property Product() As Product
            Get
                Return Me.productField
            End Get
            Set
                Me.productField = value
            End Set
        End Property

        Public Property Account() As Account
            Get
                Return Me.accountField
            End Get
            Set
                Me.accountField = value
            End Set
        End Property

        ''' <summary>
        ''' Results carries a property of the same name and type, which lets a caller match a reply
        ''' to its request when both are set.
        ''' </summary>
        Public Property CRMTransactionId() As System.Guid
            Get
                Return Me.cRMTransactionIdField
            End Get
            Set
                Me.cRMTransactionIdField = value
            End Set
        End Property

        Public Property FirstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
            End Set
        End Property

        Public Property LastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
            End Set
        End Property

        Public Property Address() As String
            Get
                Return Me.addressField
            End Get
            Set
                Me.addressField = value
            End Set
        End Property

        Public Property Address2() As String
            Get
                Return Me.address2Field
            End Get
            Set
                Me.address2Field = value
            End Set
        End Property

        Public Property City() As String
            Get
                Return Me.cityField
            End Get
            Set
                Me.cityField = value
            End Set
        End Property

        Public Property State() As String
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property

        Public Property PostalCode() As String
            Get
                Return Me.postalCodeField
            End Get
            Set
                Me.postalCodeField = value
            End Set
        End Property

        Public Property Country() As String
            Get
                Return Me.countryField
            End Get
            Set
                Me.countryField = value
            End Set
        End Property

        Public Property CCType() As String
            Get
                Return Me.cCTypeField
            End Get
            Set
                Me.cCTypeField = value
            End Set
        End Property

        Public Property CCNumber() As String
            Get
                Return Me.cCNumberField
            End Get
            Set
                Me.cCNumberField = value
            End Set
        End Property

        Public Property CCSecurityCode() As String
            Get
                Return Me.cCSecurityCodeField
            End Get
            Set
                Me.cCSecurityCodeField = value
            End Set
        End Property

        Public Property CCExp() As String
            Get
                Return Me.cCExpField
            End Get
            Set
                Me.cCExpField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Product description embedded in PaymentInfo; its shape is fixed by the service's schema and
    ''' its values are sent as they stand.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://welvoviaresults.solutioncenter/")>  _
    Public Class Product

        Private idField As System.Guid

        ''' <summary>
        ''' Date with no time zone information; XmlSerializer writes it as an xs:dateTime, and if
        ''' never assigned it holds Date.MinValue.
        ''' </summary>
        Private createDateField As Date

        Private nameField As String

        Private sKUField As String

        Private descriptionField As String

        Private categoryField As String

        Private priceField As Decimal

        ''' <summary>
        ''' Typed as LicenseTypes, so only values that the serializer can map for that type will
        ''' round-trip.
        ''' </summary>
        Private licenseTypeField As LicenseTypes

        Private publisherField As Publisher

        Private fullDescriptionField As String

        ''' <summary>
        ''' Version is a Decimal number, while the min/max ACT and Designer versions below are
        ''' free-form strings; they are separate fields and nothing here compares one with another.
        ''' </summary>
        Private versionField As Decimal

        ''' <summary>
        ''' Typed as States, unrelated to the String State on PaymentInfo despite the same property
        ''' name.
        ''' </summary>
        Private stateField As States

        Private minACTVersionField As String

        Private maxACTVersionField As String

        Private minDesignerVersionField As String

        Private maxDesignerVersionField As String

        Public Property Id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property CreateDate() As Date
            Get
                Return Me.createDateField
            End Get
            Set
                Me.createDateField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        Public Property SKU() As String
            Get
                Return Me.sKUField
            End Get
            Set
                Me.sKUField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
            End Set
        End Property

        Public Property Category() As String
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property

        Public Property Price() As Decimal
            Get
                Return Me.priceField
            End Get
            Set
                Me.priceField = value
            End Set
        End Property

        Public Property LicenseType() As LicenseTypes
            Get
                Return Me.licenseTypeField
            End Get
            Set
                Me.licenseTypeField = value
            End Set
        End Property

        Public Property Publisher() As Publisher
            Get
                Return Me.publisherField
            End Get
            Set
                Me.publisherField = value
            End Set
        End Property

        Public Property FullDescription() As String
            Get
                Return Me.fullDescriptionField
            End Get
            Set
                Me.fullDescriptionField = value
            End Set
        End Property

        Public Property Version() As Decimal
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property

        Public Property State() As States
            Get
                Return Me.stateField
            End Get
            Set
                Me.stateField = value
            End Set
        End Property

        Public Property MinACTVersion() As String
            Get
                Return Me.minACTVersionField
            End Get
            Set
                Me.minACTVersionField = value
            End Set
        End Property

        Public Property MaxACTVersion() As String
            Get
                Return Me.maxACTVersionField
            End Get
            Set
                Me.maxACTVersionField = value
            End Set
        End Property

        Public Property MinDesignerVersion() As String
            Get
                Return Me.minDesignerVersionField
            End Get
            Set
                Me.minDesignerVersionField = value
            End Set
        End Property

        Public Property MaxDesignerVersion() As String
            Get
                Return Me.maxDesignerVersionField
            End Get
            Set
                Me.maxDesignerVersionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Publisher details nested in Product; every member is optional text apart from Id.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://welvoviaresults.solutioncenter/")>  _
    Public Class Publisher

        Private idField As System.Guid

        Private nameField As String

        Private contactField As String

        Private phoneField As String

        Private emailField As String

        Private websiteField As String

        Private locationField As String

        Public Property Id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        Public Property Contact() As String
            Get
                Return Me.contactField
            End Get
            Set
                Me.contactField = value
            End Set
        End Property

        Public Property Phone() As String
            Get
                Return Me.phoneField
            End Get
            Set
                Me.phoneField = value
            End Set
        End Property

        Public Property Email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
            End Set
        End Property

        Public Property Website() As String
            Get
                Return Me.websiteField
            End Get
            Set
                Me.websiteField = value
            End Set
        End Property

        Public Property Location() As String
            Get
                Return Me.locationField
            End Get
            Set
                Me.locationField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Reply from MakePayment; the client only deserializes it, so the meaning and consistency of
    ''' Success, Ack and the error fields are decided by the service.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://welvoviaresults.solutioncenter/")>  _
    Public Class Results

        Private emailSentResponseField As String

        ''' <summary>
        ''' Boolean defaults to False, so a reply that omits this element reads as unsuccessful.
        ''' </summary>
        Private successField As Boolean

        ''' <summary>
        ''' Ack, CorrelationId and the three error fields are passed through as strings with no
        ''' parsing on this side.
        ''' </summary>
        Private ackField As String

        Private timeStampField As Date

        Private correlationIdField As String

        ''' <summary>
        ''' Amount here is a Double while PaymentInfo amounts are Decimal, so comparing the two
        ''' needs an explicit conversion and may differ in low-order digits.
        ''' </summary>
        Private amountField As Double

        Private transactionIdField As String

        Private errorCodeField As String

        Private errorShortField As String

        Private errorLongField As String

        ''' <summary>
        ''' Guid.Empty when the reply leaves this element out.
        ''' </summary>
        Private cRMTransactionIdField As System.Guid

        Public Property EmailSentResponse() As String
            Get
                Return Me.emailSentResponseField
            End Get
            Set
                Me.emailSentResponseField = value
            End Set
        End Property

        Public Property Success() As Boolean
            Get
                Return Me.successField
            End Get
            Set
                Me.successField = value
            End Set
        End Property

        Public Property Ack() As String
            Get
                Return Me.ackField
            End Get
            Set
                Me.ackField = value
            End Set
        End Property

        Public Property TimeStamp() As Date
            Get
                Return Me.timeStampField
            End Get
            Set
                Me.timeStampField = value
            End Set
        End Property

        Public Property CorrelationId() As String
            Get
                Return Me.correlationIdField
            End Get
            Set
                Me.correlationIdField = value
            End Set
        End Property

        Public Property Amount() As Double
            Get
                Return Me.amountField
            End Get
            Set
                Me.amountField = value
            End Set
        End Property

        Public Property TransactionId() As String
            Get
                Return Me.transactionIdField
            End Get
            Set
                Me.transactionIdField = value
            End Set
        End Property

        Public Property ErrorCode() As String
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
            End Set
        End Property

        Public Property ErrorShort() As String
            Get
                Return Me.errorShortField
            End Get
            Set
                Me.errorShortField = value
            End Set
        End Property

        Public Property ErrorLong() As String
            Get
                Return Me.errorLongField
            End Get
            Set
                Me.errorLongField = value
            End Set
        End Property

        Public Property CRMTransactionId() As System.Guid
            Get
                Return Me.cRMTransactionIdField
            End Get
            Set
                Me.cRMTransactionIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Account details nested in PaymentInfo; Id is a Guid, while DatabaseId is kept as a string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://welvoviaresults.solutioncenter/")>  _
    Public Class Account

        Private idField As System.Guid

        Private databaseIdField As String

        Private databaseNameField As String

        Private emailAddressField As String

        Private primaryContactField As String

        ''' <summary>
        ''' False unless the caller sets it; the value is sent as it stands and is not checked here.
        ''' </summary>
        Private acceptedAgreementField As Boolean

        Public Property Id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        Public Property DatabaseId() As String
            Get
                Return Me.databaseIdField
            End Get
            Set
                Me.databaseIdField = value
            End Set
        End Property

        Public Property DatabaseName() As String
            Get
                Return Me.databaseNameField
            End Get
            Set
                Me.databaseNameField = value
            End Set
        End Property

        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
            End Set
        End Property

        Public Property PrimaryContact() As String
            Get
                Return Me.primaryContactField
            End Get
            Set
                Me.primaryContactField = value
            End Set
        End Property

        Public Property AcceptedAgreement() As Boolean
            Get
                Return Me.acceptedAgreementField
            End Get
            Set
                Me.acceptedAgreementField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Event arguments for MakePaymentCompleted; the base AsyncCompletedEventArgs stores Error,
    ''' Cancelled and UserState, and this class adds the typed Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class MakePaymentCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw result array from the base class; for a failed or cancelled call it may hold no
        ''' usable value, which is why Result checks first.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only this assembly (in practice OnMakePaymentOperationCompleted) creates
        ''' these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Reading Result after a failure or cancellation throws instead of returning Nothing, so
        ''' handlers should check Error and Cancelled first.
        ''' </summary>
        Public ReadOnly Property Result() As Results
            Get
                ' Throws InvalidOperationException if the call was cancelled, or a
                ' TargetInvocationException wrapping Error if it failed; only a successful call
                ' reaches the cast.
                Me.RaiseExceptionIfNecessary
                ' Element zero is the deserialized Results, in the same position the synchronous
                ' MakePayment reads it from.
                Return CType(Me.results(0),Results)
            End Get
        End Property
    End Class
End Namespace
