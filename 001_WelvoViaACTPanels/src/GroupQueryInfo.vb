''' <summary>
''' A data component that lets users filter groups by an advanced query and lists the groups that
''' match. PropertiesForm opens a QueryDialog, and when that dialog closes without being cancelled,
''' QL_Closing stores the criteria array and the dialog's XML form of the query. Serialize writes
''' that XML as a Data attribute and Deserialize reads it back and rebuilds the criteria, so Clone
''' copies a component by a round trip through XML. Components checks the stored criteria and runs
''' them through the ACT lookups to get the groups, raising the retrieve-data events around the
''' work. A right-click action opens the selected groups in the ACT user interface.
''' </summary>
Public Class GroupQueryInfo
    Inherits BaseACTComponent

    ''' <summary>
    ''' Criteria used by Components to run the lookup. QL_Closing or Deserialize sets it, and while
    ''' it is Nothing or empty, Components returns Nothing.
    ''' </summary>
    Private Criteria() As Act.Framework.Lookups.Criteria
    ''' <summary>
    ''' Saved XML form of the query. While it is empty, PropertiesForm opens a blank dialog instead
    ''' of reloading a previous query.
    ''' </summary>
    Private XML As String = ""

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Group Query"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Group Query allows users to filter from any group fields by an advanced query."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Group"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.GroupQuery
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            ' The component is offered only when the version check passes and an ACT application
            ' is available.
            If Globals.IsVersionAllowed Then
                Return Globals.ACTApp IsNot Nothing
            End If

            Return False
        End Get
    End Property

    ''' <summary>
    ''' Produces no printed output.
    ''' </summary>
    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean

        Return False

    End Function

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' Each read builds a new dialog. The Closing handler is attached before the dialog is
            ' returned, so the user's result reaches this component.
            Dim frm As New QueryDialog(Globals.ACTApp, QueryDialog.LookupComponents.Group)
            frm.LookupComponent = QueryDialog.LookupComponents.Group
            AddHandler frm.Closing, AddressOf Me.QL_Closing

            ' Reloads the stored query so the user edits the previous query instead of starting
            ' over.
            If XML <> "" Then
                frm.LoadFromXML(XML)
            End If

            Return CType(frm, System.Windows.Forms.Form)

        End Get
    End Property

    Private Sub QL_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        ' The handler detaches on its first call, so the closed form keeps no link to this
        ' component.
        RemoveHandler CType(sender, System.Windows.Forms.Form).Closing, AddressOf Me.QL_Closing

        ' A cancelled dialog leaves the stored query as it was.
        If CType(sender, System.Windows.Forms.Form).DialogResult = System.Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If
        ' The dialog's Lookup list becomes a typed Criteria array, and its XML is saved next to it
        ' so the two stay in step.
        Criteria = CType(CType(sender, QueryDialog).Lookup.ToArray(GetType(Act.Framework.Lookups.Criteria)), Act.Framework.Lookups.Criteria())
        XML = CType(sender, QueryDialog).SaveToXML
    End Sub

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            ' The manager field is looked up under the Company component type, by its column name.
            Return ACTComponentController.GetField(Globals.ComponentTypes.Company, ACTComponentController.FieldNameType.Name, "TBL_GROUP.MANAGERUSERNAME")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            Dim fl As New ArrayList()

            fl.AddRange(ACTComponentController.GetGroupFields)

            Return fl
        End Get
    End Property

    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection
        Get
            Dim fl As New ArrayList()

            Return fl
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim fl As New ArrayList()

            Return fl
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Writes an ACTComponent element with the component type, holding a GroupQuery element whose
    ''' Data attribute is the query XML. Deserialize expects this shape.
    ''' </summary>
    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("ACTComponent")
        xw.WriteAttributeString("Type", Globals.ComponentTypes.GroupQuery)
        xw.WriteStartElement("GroupQuery")
        xw.WriteAttributeString("Data", XML)
        xw.WriteEndElement()
        xw.WriteEndElement()
    End Sub

    Public Overrides Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        ' Reads forward and stops once the reader is on a node named GroupQuery. Elements with
        ' other names are passed over.
        Do
            reader.Read()
            If reader.NodeType = System.Xml.XmlNodeType.Element Then
                Select Case reader.LocalName
                    Case "ACTComponent"

                    Case "GroupQuery"
                        ' Criteria are rebuilt from the stored XML, so Components can run the
                        ' query without the dialog.
                        XML = reader.Item("Data")
                        Criteria = Query.LoadFromXML(Globals.ACTApp, XML)
                End Select
            End If
        Loop Until (reader.LocalName = "GroupQuery")
    End Sub

    Public Overrides Property Components() As System.Collections.ICollection
        Get
            ' A collection set through the setter is returned as is, with no query and no
            ' retrieve-data events.
            If _Components IsNot Nothing Then
                Return _Components
            End If

            onRetrieveDataBegin(Me, New System.EventArgs)

            If (Not Criteria Is Nothing) AndAlso (Criteria.Length > 0) Then
                ' Crit, with real dates in place, is what gets validated and looked up. The stored
                ' Criteria array is what keeps the saved query.
                Dim Crit As Act.Framework.Lookups.Criteria() = Query.GetRealDates(Criteria)

                Try
                    ' An invalid query shows a message, writes a log entry, raises the complete
                    ' event and returns Nothing.
                    Globals.ACTApp.Lookups.ValidateCriteria(Crit)
                Catch ex As Exception
                    MsgBox("Your query is invalid.", MsgBoxStyle.Critical)
                    Logging.WriteToLog("Your query is invalid.", Logging.DiagnosticLevel.Minimal)
                    onRetrieveDataComplete(Me, New System.EventArgs)
                    Return Nothing
                End Try

                Try
                    ' The first criterion's left and the last criterion's right parenthesis counts
                    ' are saved before the lookup. If they differ afterwards, they are written
                    ' back, so the stored query keeps its grouping.
                    Dim lt As Byte = Criteria(0).LeftParentheses
                    Dim rt As Byte = Criteria(Criteria.Length - 1).RightParentheses

                    Dim ag As Act.Framework.Lookups.GroupLookup = Globals.ACTApp.Lookups.LookupGroupsReplace(Crit)

                    If Criteria(0).LeftParentheses <> lt Then
                        Criteria(0).LeftParentheses = lt
                    End If

                    If Criteria(Criteria.Length - 1).RightParentheses <> rt Then
                        Criteria(Criteria.Length - 1).RightParentheses = rt
                    End If

                    ' Passing Nothing to GetGroups yields the list of matching groups, which is
                    ' returned as the component's collection.
                    Dim grps As Act.Framework.Groups.GroupList = ag.GetGroups(Nothing)

                    onRetrieveDataComplete(Me, New System.EventArgs)

                    Return grps
                Catch ex As Act.Framework.Lookups.CriteriaValidationException
                    onRetrieveDataComplete(Me, New System.EventArgs)
                    Return Nothing
                End Try
            Else
                ' With no criteria stored, the complete event is still raised so listeners see a
                ' finished retrieval.
                onRetrieveDataComplete(Me, New System.EventArgs)
                Return Nothing
            End If
        End Get
        Set(ByVal Value As System.Collections.ICollection)
            _Components = Value
        End Set

    End Property

    Public Overrides Sub DoubleClickAction(ByVal Component As Object)
        Return
    End Sub

    Default Public Overrides ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get
            Dim actions As New System.Collections.Generic.List(Of RightClickAction)

            ' "Go To Group" is offered only when the ACT user interface is available.
            If Not Globals.ACTUI Is Nothing Then
                actions.Add(New RightClickAction("Go To Group", AddressOf GoToGroup))
            End If

            Return actions
        End Get
    End Property

    ''' <summary>
    ''' Collects Group IDs from the Tag of each selected list item, skipping items without a Tag.
    ''' For example, two tagged items open the group list view showing both groups, one opens that
    ''' group's detail view, and none does nothing.
    ''' </summary>
    Private Sub GoToGroup(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            Dim GroupIDs As New ArrayList

            For Each lvi As System.Windows.Forms.ListViewItem In e.SelectedObjects
                If Not lvi.Tag Is Nothing Then
                    GroupIDs.Add(CType(lvi.Tag, Act.Framework.Groups.Group).ID)
                End If
            Next

            ' The groups are fetched before the count check, so with no IDs this call gets an
            ' empty ID array.
            Dim gl As Act.Framework.Groups.GroupList = Globals.ACTApp.Groups.GetGroupsByID(Nothing, CType(GroupIDs.ToArray(GetType(Guid)), System.Guid()))

            If GroupIDs.Count = 0 Then
                Exit Sub
            ElseIf GroupIDs.Count > 1 Then
                Globals.ACTUI.ApplicationState.CurrentGroupList = gl
                Globals.ACTUI.UIGroupManager.ShowListView()
            Else
                Globals.ACTUI.UIGroupManager.ShowGroup(gl.Item(0))
                Globals.ACTUI.UIGroupManager.ShowDetailView()
            End If
        End If
    End Sub

    Public Overrides ReadOnly Property KPIs() As System.Collections.Generic.List(Of KPI)
        Get
            Return New System.Collections.Generic.List(Of KPI)
        End Get
    End Property

    ''' <summary>
    ''' Serializes this component to an indented string, creates a new instance of the same runtime
    ''' type and deserializes the string into it. Only the query XML is carried over and the
    ''' criteria are rebuilt from it, while a collection set through the Components setter is not
    ''' copied.
    ''' </summary>
    Public Overrides Function Clone() As IDataComponent
        Dim settings As New Xml.XmlWriterSettings
        settings.NewLineChars = vbCrLf
        settings.Indent = True
        settings.IndentChars = vbTab

        Dim sb As New System.Text.StringBuilder
        Dim wr As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, settings)

        Serialize(wr)
        wr.Flush()

        Dim result As IDataComponent = CType(System.Activator.CreateInstance(Me.GetType), IDataComponent)

        Dim set2 As New Xml.XmlReaderSettings
        Dim reader2 As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(sb.ToString), set2)

        result.Deserialize(reader2)

        Return result
    End Function

    Public Overrides ReadOnly Property IsDepricated() As Boolean
        Get
            Return False
        End Get
    End Property

End Class
