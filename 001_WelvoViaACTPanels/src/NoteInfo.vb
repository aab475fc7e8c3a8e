' Exposes notes from the host application's framework as a selectable data component, supplying
' its display text, field lists, default columns and graph fields. Data retrieval runs through
' Components, which queries notes for the contacts in Group using FilterCriteria (a date range on
' DateField plus a manager-name filter) and sorts them newest first. Right-click actions delete
' the selected notes or jump to their linked contacts. Both actions read the Note objects stored
' in the Tag of the selected list view items. Serialization adds nothing to the base class.
Imports System.Collections
Imports System.Windows.Forms
Imports System.Reflection
Imports Act.WelvoVia.QueryFramework
Imports System.Xml
Imports Act.UI
Imports Act.UI.Core

Public Class NoteInfo
    Inherits ACTEntityComponent


#Region " Component Info - Overrides "

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Note"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "Selecting Note allows users to view all Notes in the ACT! database within a specified date range."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Notes/History"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.Note
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            If IsVersionAllowed Then
                ' The component is offered only when the version check passes and an application
                ' object is present.
                Return Not (ACTApp Is Nothing)
            Else
                Return False
            End If
        End Get
    End Property

    Protected Overrides ReadOnly Property DefaultDateTo() As String
        Get
            ' The upper end of the default date window is given as a keyword string, not a fixed
            ' date.
            Return "Today"
        End Get
    End Property

    Public Overrides ReadOnly Property PropertiesForm() As System.Windows.Forms.Form
        Get
            ' A new preferences form is built on each read and bound to this component before it
            ' is returned.
            Dim plf As New NoteListPreferences
            plf.SetComponent(Me)
            Return plf
        End Get
    End Property

    Public Overrides ReadOnly Property fdRecordManager() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "ManageUserName")
        End Get
    End Property

    Public Overrides ReadOnly Property Fields() As System.Collections.ICollection
        Get
            ' Note fields come first, then contact and company fields, so list columns can draw on
            ' the note's linked contact and company as well as the note itself.
            Dim _Fields As New ArrayList
            _Fields.AddRange(ACTComponentController.GetNoteFields)
            _Fields.AddRange(ACTComponentController.GetContactFields)
            _Fields.AddRange(ACTComponentController.GetCompanyFields)
            Return _Fields
        End Get
    End Property

    Public Overrides ReadOnly Property GraphShortFieldList() As System.Collections.ICollection

        Get
            Dim fieldList As New ArrayList
            ' The graph list starts with the note date and manager, then adds the contact query's
            ' own short list.
            fieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "DisplayDate"))
            fieldList.Add(ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "ManageUserName"))

            Dim queryInfo As New ContactQueryInfo()
            fieldList.AddRange(queryInfo.GraphShortFieldList)

            Return fieldList
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultFields() As System.Collections.ICollection
        Get
            Dim _Fields As New ArrayList
            ' Each default column is 100 wide: date, contact summary, then note text.
            _Fields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "DisplayDate"), 100))
            _Fields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "ContactSummary"), 100))
            _Fields.Add(New ListColumn(ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "NoteText"), 100))
            Return _Fields
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphCategoryField() As IField
        Get
            Return ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "ManageUserName")
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultGraphGroupField() As IField
        Get
            Return MyBase.DefaultGraphGroupField
        End Get
    End Property

#End Region


#Region " Serialization "

    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        ' Both overrides only forward to the base, so no note-specific settings are written or
        ' read.
        MyBase.InnerSerialize(xw)
    End Sub

    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
    End Sub
#End Region

#Region " Dynamic  Filters and Sort Criteria "

    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            ' When no date field has been chosen, the note's display date is used for filtering.
            If _DateField Is Nothing Then
                Return ACTComponentController.GetField(Globals.ComponentTypes.Note, ACTComponentController.FieldNameType.Name, "DisplayDate")
            Else
                Return _DateField
            End If
        End Get
    End Property

    Public Overrides ReadOnly Property Group() As Act.Framework.Groups.Group
        Get
            ' An empty GroupID selects all contacts; otherwise the ID string is parsed as a Guid
            ' and the first group of the lookup result is used.
            If GroupID <> "" Then
                Return ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(GroupID)})(0)
            Else
                Return Globals.GetAllContactsGroup()
            End If
        End Get
    End Property

    Public NotOverridable Overrides ReadOnly Property FilterCriteria() As Act.Framework.IFilterCriteria()
        Get
            ' The list is rebuilt on every read, so later changes to DateFrom, DateTo or UserNames
            ' take effect; the shared field keeps only the latest set.
            _FilterCriteria = New ArrayList

            Dim dtFilter As New Act.Framework.DateFilterCriteria(DateField.FieldDescriptor, DateFrom, DateTo)
            ' This keeps only notes whose manager name is in UserNames.
            Dim inFilter As New Act.Framework.InFilterCriteria(New Act.Framework.Notes.NoteFieldDescriptor(Act.Framework.Notes.NoteField.ManageUserName), UserNames)

            _FilterCriteria.Add(dtFilter)
            _FilterCriteria.Add(inFilter)

            ' ToArray with the interface type yields the typed array the property must return.
            Return _FilterCriteria.ToArray(GetType(Act.Framework.IFilterCriteria))

        End Get
    End Property
#End Region

#Region " Component Retrieval Functionality "

    Public Overrides Property Components() As System.Collections.ICollection
        Get
            ' A collection already held by the base, for example one assigned through the setter,
            ' is returned without running a query.
            If Not MyBase.Components Is Nothing Then
                Return MyBase.Components
            Else
                ' Begin and complete events bracket the query; the timeout branch raises
                ' completion itself before its early return.
                onRetrieveDataBegin(Me, New EventArgs)

                Dim list As Act.Framework.Notes.NoteList = Nothing

                ' The single sort key is display date, descending, so the newest notes come first.
                Dim sortCriteria As Act.Framework.Notes.NoteSortCriteria() = New Act.Framework.Notes.NoteSortCriteria() {New Act.Framework.Notes.NoteSortCriteria(New Act.Framework.Notes.NoteFieldDescriptor(Act.Framework.Notes.NoteField.DisplayDate), System.ComponentModel.ListSortDirection.Descending)}

                Try
                    ' Notes are gathered for the contacts in Group. The result is not stored in
                    ' the base, so every read re-queries while the base holds nothing.
                    list = ACTApp.Notes.GetNotes(sortCriteria, Group, Act.Framework.ComponentModel.AggregationType.contactGroupNotes, FilterCriteria, False)
                Catch ex As Data.SqlClient.SqlException
                    If IsErrorATimeoutMessage(ex) Then
                        ShowTimeoutError(ex, "ActivitiesList - No Group")
                        onRetrieveDataComplete(Me, New EventArgs)
                        Return Nothing
                    Else
                        ' Other SQL errors are rethrown with an empty message and the original
                        ' kept as the inner exception; completion is not raised on this path.
                        Throw New Exception("", ex)
                    End If
                Catch ex As OutOfMemoryException
                    ' Out-of-memory is only logged: list stays Nothing, completion is still raised
                    ' and Nothing is returned.
                    WriteToLog("There was too much data for ACT! to return.  Please refine your filters to show less data", Logging.DiagnosticLevel.Normal)
                End Try

                onRetrieveDataComplete(Me, New EventArgs)

                Return list
            End If
        End Get
        Set(ByVal Value As System.Collections.ICollection)
            MyBase.Components = Value
        End Set
    End Property

#End Region

#Region " Doubleclick Action Items "

    Public Overrides Sub DoubleClickAction(ByVal Note As Object)
        If ACTUI Is Nothing Then Exit Sub
    End Sub

    Public Overrides Default ReadOnly Property RightClickActions(ByVal SampleData As System.Collections.ICollection) As System.Collections.Generic.List(Of RightClickAction)
        Get

            Dim RCAs As New List(Of RightClickAction)
            ' Delete is always offered; Go To Contact is added only when the UI object exists,
            ' because it changes UI views.
            Dim rca As New RightClickAction("Delete Note", AddressOf DeleteNote)
            RCAs.Add(rca)
            If Not ACTUI Is Nothing Then
                rca = New RightClickAction("Go To Contact", AddressOf GoToContact)
                RCAs.Add(rca)
            End If


            Return RCAs
        End Get
    End Property

    Private Sub DeleteNote(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            ' Nothing is collected or deleted unless the user confirms.
            If MsgBox("Warning: This will delete all selected notes.  Are you sure that you want to continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Dim Notes As New ArrayList
                For Each obj As Windows.Forms.ListViewItem In e.SelectedObjects
                    If Not obj.Tag Is Nothing Then
                        Try
                            ' Tags are collected untyped. The cast to Note happens in ToArray
                            ' below, so a tag of another type fails there and is reported through
                            ' ErrorController.
                            Notes.Add(obj.Tag)
                        Catch ex As Exception
                            WriteToLog("Could not get note - " & ex.ToString, Logging.DiagnosticLevel.Normal)
                        End Try
                    End If
                Next

                If Notes.Count > 0 Then
                    Try
                        ' All confirmed notes are deleted in one call.
                        ACTApp.Notes.DeleteNotes(Notes.ToArray(GetType(Act.Framework.Notes.Note)))
                    Catch ex As Exception
                        ErrorController.HandleError(ex, "There was an error deleting notes")
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub GoToContact(ByVal sender As Object, ByVal e As RightClickAction.RightClickActionEventArgs)
        If e.SelectedObjects.Count > 0 Then
            Dim contacts As New ArrayList
            For Each obj As Windows.Forms.ListViewItem In e.SelectedObjects
                If Not obj.Tag Is Nothing Then
                    ' A note may link to several contacts; every contact ID is added, and IDs
                    ' shared by different notes are not merged.
                    For Each contact As Act.Framework.Contacts.Contact In CType(obj.Tag, Act.Framework.Notes.Note).ContactList
                        contacts.Add(contact.ID)
                    Next
                End If
            Next

            ' The current contact list is replaced by the contacts fetched for the collected IDs.
            ACTUI.ApplicationState.SetCurrentContactList(ACTApp.Contacts.GetContactsByID(Nothing, contacts.ToArray(GetType(Guid))), Nothing)
            ' The choice uses the count of collected IDs, duplicates included. For example, two
            ' notes on the same contact give 2 and open the list view, while one note with one
            ' contact gives 1 and opens the detail view.
            If contacts.Count > 1 Then
                ACTUI.UIContactManager.ShowListView()
            Else
                ACTUI.UIContactManager.ShowDetailView()
            End If
        End If
    End Sub

#End Region

End Class
