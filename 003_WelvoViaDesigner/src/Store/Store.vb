' Defines the data shapes and completion plumbing for a web service's operations: serializable
' classes for accounts, resellers, publishers, products, product files and purchases, enums for
' their coded values, and a handler delegate per asynchronous operation, most paired with their
' own completion-arguments class. The data classes are plain property bags; XmlSerializer reads
' and writes their public read-write properties under the XML namespace named in each XmlType
' attribute. A completion-arguments instance is built through its Friend constructor from the
' call's results array, error and cancellation flag. A handler then reads Result, which rethrows
' any failure or cancellation before casting element zero to the operation's return type. Two
' delegates take only the base AsyncCompletedEventArgs, so those operations report completion
' without a value.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


Namespace Store

    ''' <summary>
    ''' Account record exchanged with the service. DesignerCategory("code") makes Visual Studio open
    ''' the class as code rather than in the component designer, and DebuggerStepThrough makes the
    ''' debugger step over its accessors. Serializable lets runtime formatters copy the private
    ''' fields by name, so renaming a field breaks data stored that way. Renaming a property changes
    ''' the XML element name that XmlSerializer writes and expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/")>  _
    Public Class Account

        ''' <summary>
        ''' Backing store for Id. Every property in these data classes reads and writes its field
        ''' directly, with no validation, defaulting or change notification, so any rule on values
        ''' must be applied by the caller.
        ''' </summary>
        Private idField As System.Guid

        Private databaseIdField As String

        Private databaseNameField As String

        Private emailAddressField As String

        Private primaryContactField As String

        ''' <summary>
        ''' A Boolean is a value type, so XmlSerializer always writes this element; an account whose
        ''' flag was never set is sent as False rather than left out.
        ''' </summary>
        Private acceptedAgreementField As Boolean

        ''' <summary>
        ''' Nothing here generates an identifier; a new Account keeps the Guid type's default until
        ''' the caller or a deserialized response supplies one.
        ''' </summary>
        Public Property Id() As System.Guid
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' Kept as a String rather than a Guid or number, so whatever text the service sends
        ''' round-trips unchanged. String properties left as Nothing are omitted from the XML that
        ''' XmlSerializer writes.
        ''' </summary>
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

        ''' <summary>
        ''' No format check happens on set; any string is stored and sent as given.
        ''' </summary>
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
    ''' Reseller record, returned through GetResellerCompletedEventArgs. Its attributes appear in a
    ''' different order from Account's, but the set is the same, and attribute order has no effect
    ''' on behaviour.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Reseller

        Private idField As System.Guid

        Private nameField As String

        Private codeField As String

        ''' <summary>
        ''' Decimal keeps the discount exact in base ten, so 0.15 stays 0.15 instead of becoming a
        ''' binary approximation. The setter stores any value, negative included, without a range
        ''' check.
        ''' </summary>
        Private endUserDiscountField As Decimal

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

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set
                Me.codeField = value
            End Set
        End Property

        Public Property EndUserDiscount() As Decimal
            Get
                Return Me.endUserDiscountField
            End Get
            Set
                Me.endUserDiscountField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One file attached to a product. It points at its product only through the ProductSKU and
    ''' ProductVersion strings, not through a Product reference. Pairing a file with a Product
    ''' therefore means comparing SKU with SKU, and this version text with Product.Version, which is
    ''' a Decimal.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductFile

        Private nameField As String

        Private filenameField As String

        ''' <summary>
        ''' File contents travel as text; this class neither encodes nor decodes them, so turning
        ''' them into bytes is up to whoever reads Data.
        ''' </summary>
        Private dataField As String

        Private productSKUField As String

        Private productVersionField As String

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set
                Me.nameField = value
            End Set
        End Property

        Public Property Filename() As String
            Get
                Return Me.filenameField
            End Get
            Set
                Me.filenameField = value
            End Set
        End Property

        Public Property Data() As String
            Get
                Return Me.dataField
            End Get
            Set
                Me.dataField = value
            End Set
        End Property

        Public Property ProductSKU() As String
            Get
                Return Me.productSKUField
            End Get
            Set
                Me.productSKUField = value
            End Set
        End Property

        ''' <summary>
        ''' This can only be compared with Product.Version after formatting or parsing, and Decimal
        ''' formatting follows the current culture: 2.5D.ToString() gives "2.5" where the decimal
        ''' separator is a period but "2,5" where it is a comma.
        ''' </summary>
        Public Property ProductVersion() As String
            Get
                Return Me.productVersionField
            End Get
            Set
                Me.productVersionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Publisher contact record. Product holds it as a nested object, so every serialized Product
    ''' carries a full copy of these fields rather than only the publisher's Id.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
    ''' Catalogue entry with price, license kind, state and compatibility bounds. Its LicenseType
    ''' and State properties use the Store enums declared further down; unqualified names resolve
    ''' within the enclosing Store namespace, not to the same-named Payment enums.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Product

        Private idField As System.Guid

        ''' <summary>
        ''' Date is a value type, so a Product always carries a creation date element in its XML
        ''' even when none was assigned; in that case it holds the type's default.
        ''' </summary>
        Private createDateField As Date

        Private nameField As String

        Private sKUField As String

        Private descriptionField As String

        Private categoryField As String

        ''' <summary>
        ''' Exact base-ten amount; no currency code is stored alongside it.
        ''' </summary>
        Private priceField As Decimal

        Private licenseTypeField As LicenseTypes

        ''' <summary>
        ''' May be Nothing. XmlSerializer then omits the publisher element, and code reading
        ''' Publisher.Name on such a Product throws NullReferenceException.
        ''' </summary>
        Private publisherField As Publisher

        Private fullDescriptionField As String

        ''' <summary>
        ''' Version is a Decimal while the compatibility bounds below are Strings, so checking
        ''' Version against a bound needs an explicit parse or format step.
        ''' </summary>
        Private versionField As Decimal

        Private stateField As States

        ''' <summary>
        ''' The bounds are free text; nothing in this class parses or orders them, and a bound left
        ''' as Nothing is left out of the XML.
        ''' </summary>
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
    ''' Links an Account to a Product with a quantity, a purchase kind and license text. Both are
    ''' held as full nested objects, so one serialized Purchase repeats the whole account and
    ''' product, the product's publisher included.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Purchase

        Private accountField As Account

        Private productField As Product

        ''' <summary>
        ''' No lower bound is enforced; zero or negative quantities are stored and sent as given.
        ''' </summary>
        Private quantityField As Integer

        Private licenseDetailsField As String

        ''' <summary>
        ''' A new Purchase whose Type is never set holds Full, because Full is the first
        ''' PurchaseType member and so has the value 0.
        ''' </summary>
        Private typeField As PurchaseType

        ''' <summary>
        ''' This is not nullable, so Full and Free purchases carry an expiration value too. The
        ''' value alone cannot show whether an expiry applies; only Type marks a trial.
        ''' </summary>
        Private trialExpirationDateField As Date

        Public Property Account() As Account
            Get
                Return Me.accountField
            End Get
            Set
                Me.accountField = value
            End Set
        End Property

        Public Property Product() As Product
            Get
                Return Me.productField
            End Get
            Set
                Me.productField = value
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

        Public Property LicenseDetails() As String
            Get
                Return Me.licenseDetailsField
            End Get
            Set
                Me.licenseDetailsField = value
            End Set
        End Property

        Public Property Type() As PurchaseType
            Get
                Return Me.typeField
            End Get
            Set
                Me.typeField = value
            End Set
        End Property

        Public Property TrialExpirationDate() As Date
            Get
                Return Me.trialExpirationDateField
            End Get
            Set
                Me.trialExpirationDateField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Outcome of the asynchronous account-existence check. The base class keeps the error, the
    ''' cancellation flag and the caller's state token; this class adds only the raw results array
    ''' from which Result is taken.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DoesAccountExistCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Raw return values of the call, in order; this class reads only element zero. The
        ''' constructor keeps the array reference itself rather than a copy, so later changes to
        ''' that array show through Result.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend limits construction to code in this assembly; handlers elsewhere only receive
        ''' instances. The exception and cancelled arguments go straight to the base class, which
        ''' Result consults before it touches the array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' RaiseExceptionIfNecessary throws TargetInvocationException wrapping the error if the
        ''' call failed, or InvalidOperationException if it was cancelled. A handler that wants to
        ''' avoid an exception must check Error and Cancelled before reading Result.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Element zero is an Object, so VB converts it at run time: a boxed True gives
                ' True, a boxed Integer 1 also gives True, and Nothing gives False rather than
                ' failing. A results array that is Nothing or empty throws when indexed.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns an Account. The same failure check guards Result here as in every
    ''' completion-arguments class in this file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Account
            Get
                Me.RaiseExceptionIfNecessary
                ' For a class type, the cast throws InvalidCastException when element zero holds
                ' anything other than an Account. A Nothing element comes back as Nothing, so a
                ' handler must test Result before reading its properties.
                Return CType(Me.results(0),Account)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as GetAccountCompletedEventArgs, but a separate type, so each operation's
    ''' completed event has its own handler delegate and arguments class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreateAccountCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Account
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Account)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Boolean outcome of creating a purchase; conversion works as in
    ''' DoesAccountExistCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class CreatePurchaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing is cached: each read of Result repeats the failure check and the
                ' conversion.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Boolean outcome of updating a purchase's license details.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdatePurchaseLicenseDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Boolean outcome of a purchase update. It and the class above differ only in name, which
    ''' keeps their completed events distinct.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdatePurchaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries the list of purchases an asynchronous query returned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPurchasesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Purchase()
            Get
                Me.RaiseExceptionIfNecessary
                ' This is a reference cast: a Purchase() array comes back as the same array
                ' instance, so edits to its elements are seen by anyone else holding it. A
                ' zero-length array stays empty, which is distinct from a Nothing result.
                Return CType(Me.results(0),Purchase())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-purchase counterpart of GetPurchasesCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPurchaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Purchase
            Get
                Me.RaiseExceptionIfNecessary
                ' Any other object type in element zero throws InvalidCastException here, after
                ' the failure check has passed.
                Return CType(Me.results(0),Purchase)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Carries the product list an asynchronous catalogue query returned.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProductsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Product()
            Get
                Me.RaiseExceptionIfNecessary
                ' Array covariance lets only a Product() array, or an array of a type derived from
                ' Product, pass this cast. An Object() array holding Products does not pass and
                ' throws InvalidCastException.
                Return CType(Me.results(0),Product())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-product result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProductCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Product
            Get
                Me.RaiseExceptionIfNecessary
                ' Element zero must be a Product or Nothing; Nothing reaches the handler
                ' unchanged.
                Return CType(Me.results(0),Product)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Product-file list result. This class and the two after it have identical members and the
    ''' same Result type, ProductFile(); they differ only by name, so each operation keeps a
    ''' distinct completed event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProductFilesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ProductFile()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProductFile())
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProductFilesByNameCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ProductFile()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProductFile())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Third ProductFile() result; its Result behaves exactly as in
    ''' GetProductFilesCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProductFilesDetailsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As ProductFile()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),ProductFile())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-reseller result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetResellerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Reseller
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Reseller)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Quantity-discount result, typed loosely as an Object array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetQuantityDiscountsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Object()
            Get
                Me.RaiseExceptionIfNecessary
                ' Elements keep whatever runtime type they arrived with, and array covariance lets
                ' any reference-type array pass the cast. For example, a String() of three items
                ' comes back as an Object() of length three holding those strings. An Integer()
                ' would throw, since value-type arrays are not covariant.
                Return CType(Me.results(0),Object())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Policy text result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetPrivacyPolicyCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to String converts by VB rules: a boxed Integer 42 becomes "42", and
                ' Nothing stays Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Terms text result; Result converts as in GetPrivacyPolicyCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetEndUserTermsAndConditionsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Tax-rate result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetTaxRateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Decimal
            Get
                Me.RaiseExceptionIfNecessary
                ' Conversion from Object to Decimal: a boxed Decimal 0.2 passes through, a boxed
                ' Integer 7 becomes 7, and Nothing becomes 0. A missing rate therefore reads as
                ' zero instead of failing.
                Return CType(Me.results(0),Decimal)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' XmlSerializer writes enum values by member name, so renaming Active or Inactive changes the
    ''' text on the wire, and text matching no member makes deserialization throw. These members
    ''' carry the same names and XML namespace as Payment.States, yet form a separate type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/")>  _
    Public Enum States

        Active

        Inactive
    End Enum

    ''' <summary>
    ''' Declaration order fixes the numeric values: PerAccount 0, PerUser 1 and Unlimited 2. These
    ''' values matter to casts and runtime formatters, while the XML carries the names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/")>  _
    Public Enum LicenseTypes

        PerAccount

        PerUser

        Unlimited
    End Enum

    ''' <summary>
    ''' Click is 0 and GetTrial is 1. Since the XML carries names, inserting a member before
    ''' GetTrial changes its integer but not its wire form.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/")>  _
    Public Enum ProductActionType

        Click

        GetTrial
    End Enum

    ''' <summary>
    ''' Values are Full 0, Trial 1 and Free 2; reordering the members would change which kind an
    ''' unset Purchase.Type reports.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.225"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://storeservice.example/")>  _
    Public Enum PurchaseType

        Full

        Trial

        Free
    End Enum

    ''' <summary>
    ''' Each operation's completed event gets its own delegate, so a handler receives the matching
    ''' arguments class and reads a typed Result without casting.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CreateAccountCompletedEventHandler(ByVal sender As Object, ByVal e As CreateAccountCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CreatePurchaseCompletedEventHandler(ByVal sender As Object, ByVal e As CreatePurchaseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdatePurchaseCompletedEventHandler(ByVal sender As Object, ByVal e As UpdatePurchaseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdatePurchaseLicenseDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As UpdatePurchaseLicenseDetailsCompletedEventArgs)

    ''' <summary>
    ''' Takes the base AsyncCompletedEventArgs: this operation yields no return value, only error,
    ''' cancellation and the caller's state token.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub CreateProductActionCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' Pairs with DoesAccountExistCompletedEventArgs, whose Result is a Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub DoesAccountExistCompletedEventHandler(ByVal sender As Object, ByVal e As DoesAccountExistCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetAccountCompletedEventHandler(ByVal sender As Object, ByVal e As GetAccountCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetEndUserTermsAndConditionsCompletedEventHandler(ByVal sender As Object, ByVal e As GetEndUserTermsAndConditionsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPrivacyPolicyCompletedEventHandler(ByVal sender As Object, ByVal e As GetPrivacyPolicyCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetProductCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetProductFilesByNameCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductFilesByNameCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetProductFilesCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductFilesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetProductFilesDetailsCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductFilesDetailsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetProductsCompletedEventHandler(ByVal sender As Object, ByVal e As GetProductsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPurchaseCompletedEventHandler(ByVal sender As Object, ByVal e As GetPurchaseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetPurchasesCompletedEventHandler(ByVal sender As Object, ByVal e As GetPurchasesCompletedEventArgs)

    ''' <summary>
    ''' Its handler receives an Object() Result whose element types are not fixed by this file.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetQuantityDiscountsCompletedEventHandler(ByVal sender As Object, ByVal e As GetQuantityDiscountsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetResellerCompletedEventHandler(ByVal sender As Object, ByVal e As GetResellerCompletedEventArgs)

    ''' <summary>
    ''' Its handler reads a Decimal rate, which is zero when the response element was Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub GetTaxRateCompletedEventHandler(ByVal sender As Object, ByVal e As GetTaxRateCompletedEventArgs)

    ''' <summary>
    ''' Like CreateProductActionCompletedEventHandler, it carries only completion, error and
    ''' cancellation, with no Result property to read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.1")>  _
    Public Delegate Sub UpdateAccountDesignerSNCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

End Namespace
