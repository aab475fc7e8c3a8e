' Defines the panel components for opportunity products, synchronization databases, users and a
' demo-date updater. Each one plugs into a shared base component by overriding its name, group,
' permission check, field lists, default columns and graph fields. Data is produced by each
' Components getter. ProductInfo takes its base class's opportunity list, flattens it to products,
' optionally filters them by saved product names, and records each product's parent opportunity so
' selections and double-clicks can resolve back to that opportunity. SyncInfo and UserInfo load
' and cache their lists only for the Administrator role, and only ProductInfo persists settings
' beyond its component type.
Option Explicit On 
Option Strict On

Imports System.Collections
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Net.Mail
Imports System.ComponentModel
Imports Act.Framework.Opportunities
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Activities
Imports Act.Framework.Attachments
Imports Act.Framework.Users
Imports Act.Framework.Synchronization
Imports System.Runtime.InteropServices

#Region "ACTComponents"

#Region "Opportunities"

#Region "ProductInfo"
''' <summary>
''' A panel whose rows are OpportunityProduct objects, not opportunities. It inherits
''' OpportunityInfo so the opportunities it starts from come from the base Components getter.
''' </summary>
Public Class ProductInfo
    Inherits OpportunityInfo

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Product"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Product allows users to view opportunity product data from the ACT! database."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Opportunity"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Product
        End Get
    End Property

    ''' <summary>
    ''' A new preferences form is built and bound to this component on every read, so each caller
    ''' gets its own form instance.
    ''' </summary>
    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            Dim productsForm As New ProductsListPreferences
            productsForm.SetComponent(Me)
            Return productsForm
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            ' Allowed only when the version check passes and an ACT application object exists; the
            ' result does not depend on the user's role.
            If Globals.IsVersionAllowed Then Return Not Globals.ACTApp Is Nothing Else Return False
        End Get
    End Property

    ''' <summary>
    ''' Links each OpportunityProduct returned by Components to the Opportunity it was read from.
    ''' Components clears and refills it, and GetOpportunity reads it first. It is created lazily by
    ''' the property below, so it is never Nothing when accessed through that property.
    ''' </summary>
    Private _OpportunityProductRelationship As Hashtable
    Private ReadOnly Property OpportunityProductRelationship() As Hashtable
        Get
            If _OpportunityProductRelationship Is Nothing Then _
                _OpportunityProductRelationship = New Hashtable
            Return _OpportunityProductRelationship
        End Get
    End Property

    ''' <summary>
    ''' Products have no manager field in this list, so the manager is taken from the opportunity's
    ''' Manager field.
    ''' </summary>
    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, ACTComponentController.FieldNameType.Name, "Manager")
        End Get
    End Property

    ''' <summary>
    ''' Offers product fields first, then opportunity, activity, company and contact fields, in that
    ''' order, so a product row can be shown with columns from its related records.
    ''' </summary>
    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim fieldList As New ArrayList()
            fieldList.AddRange(ACTComponentController.GetProductFields())
            fieldList.AddRange(ACTComponentController.GetOpportunityFields())
            fieldList.AddRange(ACTComponentController.GetActivityFields())
            fieldList.AddRange(ACTComponentController.GetCompanyFields())
            fieldList.AddRange(ACTComponentController.GetContactFields())
            Return fieldList
        End Get
    End Property

    ''' <summary>
    ''' Graphable fields are product Name and ItemNumber, followed by the short lists of a fresh
    ''' OpportunityInfo and a fresh ContactQueryInfo.
    ''' </summary>
    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            Dim shortFields As New ArrayList
            shortFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Product, _
                ACTComponentController.FieldNameType.Name, "Name"))
            shortFields.Add(ACTComponentController.GetField(Globals.ComponentTypes.Product, _
                ACTComponentController.FieldNameType.Name, "ItemNumber"))
            shortFields.AddRange(New OpportunityInfo().GraphShortFieldList)
            shortFields.AddRange(New ContactQueryInfo().GraphShortFieldList)
            Return shortFields
        End Get
    End Property

    ''' <summary>
    ''' Seven default columns mix opportunity and product fields. Each is 100 wide except Price,
    ''' which is 60.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim columnList As New ArrayList
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity,
                 ACTComponentController.FieldNameType.Name, "EstimatedCloseDate"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Product,
                 ACTComponentController.FieldNameType.Name, "Name"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity,
                 ACTComponentController.FieldNameType.Name, "Company"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity,
                ACTComponentController.FieldNameType.Name, "Contact"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity,
                     ACTComponentController.FieldNameType.Name, "Stage"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Product,
                 ACTComponentController.FieldNameType.Name, "Price"), 60))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Opportunity,
                    ACTComponentController.FieldNameType.Name, "Manager"), 100))
            Return columnList
        End Get

    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Opportunity, _
                ACTComponentController.FieldNameType.Name, "Manager")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            ' Keeps the group field chosen by OpportunityInfo.
            Return MyBase.DefaultGraphGroupField
        End Get
    End Property

    ''' <summary>
    ''' The base settings are written first, then an OppProduct element that is always present. A
    ''' Products child is added only when at least one name is saved. For example, Products =
    ''' {"A","B"} writes &lt;OppProduct&gt;&lt;Products&gt;&lt;Product Name="A"/&gt;&lt;Product
    ''' Name="B"/&gt;&lt;/Products&gt;&lt;/OppProduct&gt;, while Nothing or an empty array writes
    ''' only an empty OppProduct.
    ''' </summary>
    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)

        xw.WriteStartElement("OppProduct")
        If Not Products Is Nothing AndAlso Products.Length > 0 Then
            xw.WriteStartElement("Products")
            For Each product As String In Products
                xw.WriteStartElement("Product")
                xw.WriteAttributeString("Name", product)
                xw.WriteEndElement()
            Next
            xw.WriteEndElement()
        End If
        xw.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Reads in the same order that InnerSerialize writes: the base settings first, then this loop,
    ''' which stops at the end of OppProduct, or at the end of ACTComponent when no OppProduct
    ''' element is present. If no Products element is found, Products keeps whatever value it
    ''' already had.
    ''' </summary>
    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
        Logging.WriteBeginDeserializationLoopToLog()

        Do
            reader.Read()
            Logging.WriteReaderToLog(reader)
            ' Only element nodes are dispatched. OppProduct itself needs no action, because its
            ' children are handled as the loop meets them.
            If reader.NodeType = XmlNodeType.Element Then
                Logging.WriteBeginElementToLog(reader)
                Select Case reader.LocalName
                    Case "OppProduct"
                    Case "Products"
                        Dim productList As New ArrayList
                        Logging.WriteBeginDeserializationLoopToLog()
                        ' The inner loop collects product names until the closing Products tag.
                        ' Nodes other than Product elements fall through the Select without
                        ' effect.
                        Do
                            reader.Read()
                            Logging.WriteReaderToLog(reader)
                            Logging.WriteBeginElementToLog(reader)
                            Select Case reader.LocalName
                                Case "Product"
                                    ' The indexer returns the Name attribute of the current
                                    ' Product element.
                                    productList.Add(reader("Name"))
                            End Select
                            Logging.WriteEndElementToLog(reader)
                        Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "Products"
                        Logging.WriteEndDeserializationLoopToLog()
                        ' The typed ToArray turns the collected names into a String array. A
                        ' Products element with no children gives a zero-length array rather than
                        ' Nothing.
                        Me.Products = DirectCast(productList.ToArray(GetType(String)), String())
                End Select
                Logging.WriteEndElementToLog(reader)
            End If
        Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso _
            (reader.LocalName = "OppProduct" OrElse reader.LocalName = "ACTComponent")
        Logging.WriteEndDeserializationLoopToLog()
    End Sub

    Private _Products As String()
    Public Property Products() As String()
        Get
            Return _Products
        End Get
        Set(ByVal Value As String())
            _Products = Value
        End Set
    End Property

    ''' <summary>
    ''' A value stored through the setter is returned as is. Otherwise the list is rebuilt on every
    ''' read and not cached, and the relationship map is cleared and refilled each time. For
    ''' example, with Products = {"Widget"} and two opportunities holding {Widget, Gadget} and
    ''' {Widget}, the getter returns the two Widget products and the map holds two entries. Name
    ''' matching uses ArrayList.Contains, so it is exact and case-sensitive.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            If Not _Components Is Nothing Then
                Return _Components
            Else
                Dim opportunitiesHasProductsOf As Act.Framework.Opportunities.OpportunityList = Nothing
                ' The base getter supplies the opportunities to draw from. The cast expects an
                ' OpportunityList or Nothing.
                opportunitiesHasProductsOf = CType(MyBase.Components, Act.Framework.Opportunities.OpportunityList)

                ' The begin event fires after the base retrieval. Every path below fires exactly
                ' one matching complete event before returning.
                onRetrieveDataBegin(Me, New EventArgs)
                ' With saved names, only products whose Name is in the list are kept. With no
                ' names, every product of every opportunity is returned.
                If Not Products Is Nothing AndAlso Products.Length > 0 Then
                    Dim userDefinedProducts As New ArrayList(Products)
                    Dim componentsToReturn As New ArrayList
                    Me.OpportunityProductRelationship.Clear()
                    If Not opportunitiesHasProductsOf Is Nothing Then
                        For Each opportunity As Act.Framework.Opportunities.Opportunity In opportunitiesHasProductsOf
                            For Each opportunityProduct As Act.Framework.Opportunities.OpportunityProduct In opportunity.Products
                                If userDefinedProducts.Contains(opportunityProduct.Name) Then
                                    componentsToReturn.Add(opportunityProduct)
                                    ' Keyed by the product object itself, so GetOpportunity can
                                    ' look up the row's Tag directly.
                                    OpportunityProductRelationship.Add(opportunityProduct, opportunity)
                                End If
                            Next
                        Next
                        onRetrieveDataComplete(Me, New EventArgs)
                        Return componentsToReturn
                    End If
                Else
                    Dim componentToReturn As New ArrayList
                    Me.OpportunityProductRelationship.Clear()
                    If Not opportunitiesHasProductsOf Is Nothing Then
                        For Each opportunity As Act.Framework.Opportunities.Opportunity In opportunitiesHasProductsOf
                            For Each opportunityProduct As Act.Framework.Opportunities.OpportunityProduct In opportunity.Products
                                componentToReturn.Add(opportunityProduct)
                                OpportunityProductRelationship.Add(opportunityProduct, opportunity)
                            Next
                        Next
                        onRetrieveDataComplete(Me, New EventArgs)
                        Return componentToReturn
                    End If
                End If
                ' Reached only when the base returned no opportunity list. An empty list is
                ' returned instead of Nothing.
                onRetrieveDataComplete(Me, New EventArgs)
                Return New ArrayList
            End If
        End Get
        Set(ByVal value As System.Collections.ICollection)
            MyBase.Components = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the map filled by the last Components read when it holds the product. Otherwise it asks
    ''' ACT for the opportunity by the product's OpportunityID and returns the first match. It
    ''' returns Nothing when neither finds one.
    ''' </summary>
    Public Function GetOpportunity(ByVal Product As OpportunityProduct) As Act.Framework.Opportunities.Opportunity
        Dim theOpportunity As Act.Framework.Opportunities.Opportunity = DirectCast(OpportunityProductRelationship(Product), Act.Framework.Opportunities.Opportunity)

        If theOpportunity Is Nothing Then
            Dim opportunities As Act.Framework.Opportunities.OpportunityList = Globals.ACTApp.Opportunities.GetOpportunities(New Guid() {Product.OpportunityID}, Nothing)
            If (opportunities.Count >= 1) Then
                Return opportunities(0)
            End If
        Else
            Return theOpportunity
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Converts selected product rows into their parent opportunities, so callers receive
    ''' opportunities rather than products. Rows without a Tag are skipped.
    ''' </summary>
    Protected Overrides Function GetSelectedComponents(ByVal SelectedObjects As System.Collections.ICollection) As System.Collections.ArrayList
        Dim selectedComponents As New ArrayList
        For Each selectedItem As ListViewItem In SelectedObjects
            If Not selectedItem.Tag Is Nothing Then selectedComponents.Add(GetOpportunity(DirectCast(selectedItem.Tag, Act.Framework.Opportunities.OpportunityProduct)))
        Next
        Return selectedComponents
    End Function

    ''' <summary>
    ''' Opens the product's parent opportunity in the ACT UI. It does nothing when no UI object is
    ''' available.
    ''' </summary>
    Public Overrides Sub DoubleClickAction(ByVal Opportunity As Object)
        If Not Globals.ACTUI Is Nothing Then
            Globals.ACTUI.UIOpportunityManager.ShowOpportunity(GetOpportunity(DirectCast(Opportunity, OpportunityProduct)))
        End If
    End Sub

    ''' <summary>
    ''' No KPIs; a new empty list is returned on each read.
    ''' </summary>
    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            Dim k As New List(Of KPI)
            Return k
        End Get
    End Property
End Class
#End Region

#End Region

#Region "SyncInfo"

''' <summary>
''' An admin panel that lists the synchronization subdatabases of the open database. It has no
''' properties form and saves only its type.
''' </summary>
Public Class SyncInfo : Inherits BaseACTComponent

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Synchronization"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "This panel can only be run from a publisher database.  Selecting Synchronization allows users to view synchronization data from the ACT! database and provides data such as last sync complete date, # of syncs completed and # of days left."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Admin"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Sync
        End Get
    End Property

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            If Globals.IsVersionAllowed Then
                If Not Globals.ACTApp Is Nothing Then
                    ' Manager and Administrator roles can see the panel, but Components returns
                    ' data only for Administrator. A Manager therefore sees an empty list.
                    If Globals.ACTApp.CurrentUser.Role.Name = "Manager" OrElse Globals.ACTApp.CurrentUser.Role.Name = "Administrator" Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
        ' Printing is not provided; the method draws nothing and returns False.
        Return False
    End Function

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim fieldList As New ArrayList()
            fieldList.AddRange(ACTComponentController.GetSyncFields())
            Return fieldList
        End Get
    End Property

    ''' <summary>
    ''' Eleven default columns, all taken from the sync field set and all 100 wide.
    ''' </summary>
    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim columnList As New ArrayList
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                ACTComponentController.FieldNameType.Name, "RemoteName"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                ACTComponentController.FieldNameType.Name, "DaysLeft"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                ACTComponentController.FieldNameType.Name, "SyncsCompleted"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                ACTComponentController.FieldNameType.Name, "Status"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                    ACTComponentController.FieldNameType.Name, "CreateDate"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                   ACTComponentController.FieldNameType.Name, "LastSuccessDate"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                   ACTComponentController.FieldNameType.Name, "LastAttemptDate"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                   ACTComponentController.FieldNameType.Name, "LastCompleteDate"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                ACTComponentController.FieldNameType.Name, "RecvSuccessDate"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                ACTComponentController.FieldNameType.Name, "RecvAttemptDate"), 100))

            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Sync, _
                ACTComponentController.FieldNameType.Name, "SyncDur"), 100))
            Return columnList
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField( _
               Globals.ComponentTypes.Sync, ACTComponentController.FieldNameType.Name, "RemoteName")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Writes only the ACTComponent element with the numeric ComponentType as its Type attribute.
    ''' There are no further settings, which matches the empty Deserialize.
    ''' </summary>
    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("ACTComponent")
        xw.WriteAttributeString("Type", CStr(CInt(Me.ComponentType)))
        xw.WriteEndElement()
    End Sub

    Public Overrides Sub Deserialize(ByVal reader As XmlReader)
    End Sub

    ''' <summary>
    ''' The role is checked on every read, before the cache, so a non-Administrator never receives
    ''' cached data. Unlike IsAllowed, this getter reads Globals.ACTApp without first checking it
    ''' for Nothing.
    ''' </summary>
    Public Overrides Property Components() As ICollection
        Get
            If Globals.ACTApp.CurrentUser.Role.Name = "Administrator" Then
                If Not _Components Is Nothing Then
                    Return _Components
                Else
                    onRetrieveDataBegin(Me, New EventArgs)
                    ' The list is loaded once and cached in _Components until the setter replaces
                    ' it.
                    _Components = New ArrayList
                    Dim iSyncDBs() As Act.Framework.Synchronization.SyncDB = Globals.ACTApp.SynchronizationManager.GetAllSubDBs
                    CType(_Components, ArrayList).AddRange(iSyncDBs)
                    onRetrieveDataComplete(Me, New EventArgs)
                    Return _Components
                End If
            Else
                Return New ArrayList()
            End If
        End Get
        Set(ByVal value As ICollection)
            _Components = value
        End Set
    End Property

    Public Overrides Sub DoubleClickAction(ByVal Component As Object)
    End Sub

    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            ' The returned list is always empty, with or without a UI object.
            Dim actionList As New List(Of RightClickAction)
            If Not Globals.ACTUI Is Nothing Then
            End If
            Return actionList
        End Get
    End Property

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            Return New List(Of KPI)
        End Get
    End Property

End Class
#End Region

#Region "UserInfo"

''' <summary>
''' An admin panel listing the named users of the ACT database. It is shown and filled only for the
''' Administrator role.
''' </summary>
Public Class UserInfo : Inherits BaseACTComponent

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "User"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting User provides a list of named users in the ACT! database."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Admin"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.User
        End Get
    End Property

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            If Globals.IsVersionAllowed Then
                If Not Globals.ACTApp Is Nothing Then
                    If Globals.ACTApp.CurrentUser.Role.Name = "Administrator" Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            ' The user's DisplayName serves as the record manager field.
            Return ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "DisplayName")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim fieldList As New ArrayList()
            fieldList.AddRange(ACTComponentController.GetUserFields())
            Return fieldList
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim columnList As New ArrayList
            ' Six default columns, each 100 wide.
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "UserName"), 100))
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "DisplayName"), 100))
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "Status"), 100))
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "Role"), 100))
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "LastLogonDate"), 100))
            columnList.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "DaysSinceLastLogon"), 100))

            Return columnList
        End Get

    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.User, ACTComponentController.FieldNameType.Name, "Role")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Saves only the component type, as SyncInfo does, and nothing is read back.
    ''' </summary>
    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("ACTComponent")
        xw.WriteAttributeString("Type", CStr(CInt(Me.ComponentType)))
        xw.WriteEndElement()
    End Sub

    Public Overrides Sub Deserialize(ByVal reader As XmlReader)
    End Sub

    ''' <summary>
    ''' Uses the same role-gated caching as SyncInfo: Administrators get a list loaded once from
    ''' Users.Users, and everyone else gets a new empty list.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            If Globals.ACTApp.CurrentUser.Role.Name = "Administrator" Then
                If Not _Components Is Nothing Then
                    Return _Components
                Else
                    onRetrieveDataBegin(Me, New EventArgs)
                    _Components = New ArrayList
                    Dim iUsers() As Act.Framework.Users.User = Globals.ACTApp.Users.Users
                    CType(_Components, ArrayList).AddRange(iUsers)
                    onRetrieveDataComplete(Me, New EventArgs)
                    Return _Components
                End If
            Else
                Return New ArrayList
            End If
        End Get
        Set(ByVal Value As System.Collections.ICollection)
            _Components = Value
        End Set
    End Property

    Public Overrides Sub DoubleClickAction(ByVal Component As Object)
    End Sub

    Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim actionList As New List(Of RightClickAction)
            If Not Globals.ACTUI Is Nothing Then
                ' Both actions share one handler, which tells them apart by caption. The captions
                ' therefore have to stay distinct in whether they contain "Add".
                actionList.Add(New RightClickAction("Add Delete Permissions", New RightClickAction.RightClickActionEventHandler(AddressOf AddRemoveDelete)))
                actionList.Add(New RightClickAction("Remove Delete Permissions", New RightClickAction.RightClickActionEventHandler(AddressOf AddRemoveDelete)))
            End If

            Return actionList
        End Get
    End Property


    ''' <summary>
    ''' Grants or revokes AllowDelete on each selected user. The choice comes from a case-sensitive
    ''' test for "Add" in the action name. For example, "Add Delete Permissions" sets True, and
    ''' "Remove Delete Permissions" contains no "Add" and sets False. Rows without a Tag are
    ''' skipped, and an empty selection does nothing.
    ''' </summary>
    Private Sub AddRemoveDelete(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            For Each item As ListViewItem In e.SelectedObjects
                If Not item.Tag Is Nothing Then

                    If e.Name.Contains("Add") Then
                        CType(item.Tag, Act.Framework.Users.User).AllowDelete = True
                    Else
                        CType(item.Tag, Act.Framework.Users.User).AllowDelete = False

                    End If

                End If


            Next
        End If

    End Sub

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            Return New List(Of KPI)
        End Get
    End Property

End Class

#End Region

#Region "Update Database Dates"

''' <summary>
''' An admin entry with no data of its own: Components and DateField both return Nothing. It is
''' offered only when a demo database is open.
''' </summary>
Public Class UpdateDBDatesInfo : Inherits ACTEntityComponent

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Update Database Dates"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Update the dates in an ACT! demo database."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Admin"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.UpdateDBDates
        End Get
    End Property


    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            If Globals.IsVersionAllowed Then
                If Not Globals.ACTUI Is Nothing Then
                    ' Upper-casing before the search makes the match case-insensitive. For
                    ' example, "ActDemo" becomes "ACTDEMO" and matches. This checks ACTUI for
                    ' Nothing but then reads ACTApp.
                    If UCase(Globals.ACTApp.CurrentDatabase).IndexOf("DEMO") <> -1 Then Return True Else Return False
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Get
    End Property

    Public Overrides Property Components() As ICollection
        Get
            ' The getter always returns Nothing, and the setter discards any value it is given.
            Return Nothing
        End Get
        Set(ByVal value As ICollection)

        End Set
    End Property

    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            Return Nothing
        End Get
    End Property

End Class

#End Region

#End Region
