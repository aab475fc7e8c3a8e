' Maps the rows of a DataSet, loaded from a CSV file or an OLE DB query, onto rows of a custom
' table, and saves and reloads that mapping as XML. The Contact, Company and Group match lists
' pick the existing entities that each source row belongs to. ParentMatch lists find related
' records whose IDs fill relationship fields, and DataMap lists column-to-field copies, some of
' them flagged as duplicate checks. A caller sets CustomTable and DataSet and fills or loads the
' lists before calling Import. Import then walks the rows, finds or creates custom rows, writes
' the mapped values, and reports through the RecordImporting, RecordImported and LogRecorded
' events.
Imports Act.Framework
Imports Act.Framework.CustomEntities
Imports Act.Framework.Contacts
Imports Act.Framework.Companies
Imports Act.Framework.Groups
Imports Act.Framework.Opportunities
Imports Act.Framework.MutableEntities
Imports Act.Framework.Lookups
Imports Act.Framework.ComponentModel
Imports System.ComponentModel
Imports Act.Shared.ComponentModel
Imports System.Xml
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports QWhale.Editor
Imports QWhale.Syntax
Imports WelvoVia.Designer.MetaDataManager

Public Class ImportHelper

    ''' <summary>
    ''' Set once by the constructor; its ActFwk, CTM and ATM members supply the lookups, field
    ''' descriptors and entity metadata that loading and import resolve names against.
    ''' </summary>
    Private _MetadataManager As MetaDataManager

#Region "Contructor"
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager
    End Sub

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Source-column to custom-table-field copies applied to every imported or matched row; items
    ''' with DupeCheck set are also the fields FindDupes compares.
    ''' </summary>
    Private _DataMap As New List(Of DataMapItem)
    ''' <summary>
    ''' Each list below becomes one combined lookup in GetMatchingParentRecords, and the ACTField of
    ''' each item must be a descriptor of that entity kind, because the lookup casts it to that
    ''' descriptor type.
    ''' </summary>
    Private _ContactMatch As New List(Of DataMapItem)
    Private _CompanyMatch As New List(Of DataMapItem)
    Private _GroupMatch As New List(Of DataMapItem)
    Private _OpportunityMatch As New List(Of DataMapItem)
    ''' <summary>
    ''' Keyed by related table name (with spaces), each value a List(Of DataMapItem) whose items
    ''' carry ACTFieldTable so Import can resolve the table and filter its records.
    ''' </summary>
    Private _ParentMatch As New Hashtable

    ''' <summary>
    ''' The custom table rows are written to; its DisplayName is saved as ImportEntity, and Save,
    ''' Import and FindDupes all need it set first.
    ''' </summary>
    Private _CustomEntity As CustomTable
    Private _DataSet As DataSet
    ''' <summary>
    ''' Read once at the start of each row, so the row in progress finishes first; Import never
    ''' resets it, so a later Import stops on its first row until it is cleared.
    ''' </summary>
    Private _CancelImport As Boolean

#Region "Properties"
    Public Property DataSet() As DataSet
        Get
            Return _DataSet
        End Get
        Set(ByVal value As DataSet)
            _DataSet = value
        End Set
    End Property

    Public Property ContactMatch() As List(Of DataMapItem)
        Get
            Return _ContactMatch
        End Get
        Set(ByVal value As List(Of DataMapItem))
            _ContactMatch = value
        End Set
    End Property

    Public Property CompanyMatch() As List(Of DataMapItem)
        Get
            Return _CompanyMatch
        End Get
        Set(ByVal value As List(Of DataMapItem))
            _CompanyMatch = value
        End Set
    End Property

    Public Property GroupMatch() As List(Of DataMapItem)
        Get
            Return _GroupMatch
        End Get
        Set(ByVal value As List(Of DataMapItem))
            _GroupMatch = value
        End Set
    End Property

    Public Property OpportunityMatch() As List(Of DataMapItem)
        Get
            Return _OpportunityMatch
        End Get
        Set(ByVal value As List(Of DataMapItem))
            _OpportunityMatch = value
        End Set
    End Property

    Public Property ParentMatch() As Hashtable
        Get
            Return _ParentMatch
        End Get
        Set(ByVal value As Hashtable)
            _ParentMatch = value
        End Set
    End Property

    Public Property DataMap() As List(Of DataMapItem)
        Get
            ' Recreates the list if a caller assigned Nothing, so Save, LoadDataMap and Import can
            ' always enumerate it.
            If _DataMap Is Nothing Then _DataMap = New List(Of DataMapItem)
            Return _DataMap
        End Get
        Set(ByVal value As List(Of DataMapItem))
            _DataMap = value
        End Set
    End Property

    Public Property CustomTable() As CustomTable
        Get
            Return _CustomEntity
        End Get
        Set(ByVal value As CustomTable)
            _CustomEntity = value
        End Set
    End Property

    Public Property CancelImport() As Boolean
        Get
            Return _CancelImport
        End Get
        Set(ByVal value As Boolean)
            _CancelImport = value
        End Set
    End Property

#End Region

#Region "Saving"
    ''' <summary>
    ''' Nothing is written if the dialog is cancelled. The file holds one DataMap root element with
    ''' an ImportEntity attribute, then one child element per non-empty list; LoadDataMap expects
    ''' exactly this layout.
    ''' </summary>
    Public Sub Save()
        Dim sfd As New SaveFileDialog
        sfd.Filter = "(*.xml)|*.xml"

        If sfd.ShowDialog = DialogResult.OK Then
            ' WriteStartDocument emits the XML declaration that LoadDataMap steps over with its
            ' first Read.
            Dim xtw As New Xml.XmlTextWriter(sfd.FileName, System.Text.Encoding.UTF8)
            xtw.WriteStartDocument()

            xtw.WriteStartElement("DataMap")
            xtw.WriteAttributeString("ImportEntity", CustomTable.DisplayName)

            SaveMapList(xtw, ContactMatch, "Contact")
            SaveMapList(xtw, CompanyMatch, "Company")
            SaveMapList(xtw, GroupMatch, "Group")
            SaveMapList(xtw, OpportunityMatch, "Opportunity")

            ' Each parent key becomes an element name through SaveMapList, which is how
            ' LoadDataMap recognises these groups as parent matches.
            For Each k As String In ParentMatch.Keys
                If CType(ParentMatch.Item(k), System.Collections.Generic.List(Of WelvoVia.Designer.ImportHelper.DataMapItem)).Count > 0 Then
                    SaveMapList(xtw, CType(ParentMatch.Item(k), List(Of DataMapItem)), k)
                End If
            Next

            ' Written last, as a FieldMapMatch element, which LoadDataMap routes to its own case.
            SaveMapList(xtw, DataMap, "FieldMap")

            xtw.WriteEndElement()

            xtw.WriteEndDocument()
            xtw.Flush()
            xtw.Close()
        End If
    End Sub

    ''' <summary>
    ''' The element is named after Type with spaces replaced, e.g. "Sales Order" becomes
    ''' "Sales__OrderMatch", so the name stays a valid XML name; LoadDataMap reverses the
    ''' replacement to rebuild the key.
    ''' </summary>
    Private Sub SaveMapList(ByVal xw As System.Xml.XmlWriter, ByVal MatchList As List(Of DataMapItem), ByVal Type As String)
        If MatchList.Count > 0 Then
            xw.WriteStartElement(Type.Replace(" ", "__") & "Match")
            For Each m As DataMapItem In MatchList
                ' Items with no ACT field or no source column are left out, so a saved and
                ' reloaded map can hold fewer items than the in-memory lists.
                If Not m.ACTField Is Nothing AndAlso m.SourceField <> "" Then
                    xw.WriteStartElement("MatchItem")
                    xw.WriteAttributeString("ACTField", m.ACTField.DisplayName)
                    xw.WriteAttributeString("ACTFieldTable", m.ACTFieldTable)
                    xw.WriteAttributeString("DataSourceField", m.SourceField)
                    ' The Boolean is written as its text form ("True" or "False"), which the
                    ' loaders turn back into DupeCheck.
                    xw.WriteAttributeString("DeDupe", m.DupeCheck)
                    xw.WriteEndElement()
                End If
            Next
            xw.WriteEndElement()
        End If
    End Sub
#End Region

#Region "Loading"

    ''' <summary>
    ''' Replaces all seven map lists with the contents of a file written by Save, and sets
    ''' CustomTable from the ImportEntity attribute.
    ''' </summary>
    Public Sub LoadDataMap(ByVal FileName As String)
        If Not System.IO.File.Exists(FileName) Then Throw New Exception("Could not load datamap file " & FileName & " because the file could not be found.")

        ' The whole file is read into a string and closed before parsing, so the file is not held
        ' open while descriptors are resolved.
        Dim sr As New StreamReader(FileName)
        Dim XML As String = sr.ReadToEnd
        sr.Close()

        Dim trs As New XmlReaderSettings

        Dim reader As XmlReader = XmlReader.Create(New System.IO.StringReader(XML), trs)
        ' The first Read lands on the XML declaration and the second on the DataMap root, whose
        ' ImportEntity attribute is read next.
        reader.Read()
        reader.Read()

        ' Cleared even when the file turns out to have no ImportEntity, in which case the lists
        ' stay empty and CustomTable keeps its previous value.
        _ContactMatch.Clear()
        _CompanyMatch.Clear()
        _GroupMatch.Clear()
        _OpportunityMatch.Clear()
        _ParentMatch.Clear()
        DataMap.Clear()

        Dim tbl As String
        tbl = reader.Item("ImportEntity")

        If tbl <> "" Then
            Me.CustomTable = MetadataManager.CTM.CustomTable(tbl)
            ' Runs until Read reaches the end of input, where NodeType becomes None with an empty
            ' name; each Case hands the reader to a loader that leaves it on that group's end tag.
            Do
                reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.LocalName
                        Case "ContactMatch"
                            LoadDataMapItem(reader, _ContactMatch, "Contact", CType(MetadataManager.ActFwk.Contacts.GetContactFieldDescriptors, System.ComponentModel.PropertyDescriptor()))
                        Case "CompanyMatch"
                            LoadDataMapItem(reader, _CompanyMatch, "Company", CType(MetadataManager.ActFwk.Companies.GetCompanyFieldDescriptors, System.ComponentModel.PropertyDescriptor()))
                        Case "GroupMatch"
                            LoadDataMapItem(reader, _GroupMatch, "Group", CType(MetadataManager.ActFwk.Groups.GetGroupFieldDescriptors, System.ComponentModel.PropertyDescriptor()))
                        Case "OpportunityMatch"
                            LoadDataMapItem(reader, _OpportunityMatch, "Opportunity", CType(MetadataManager.ActFwk.Opportunities.GetFieldDescriptors, System.ComponentModel.PropertyDescriptor()))
                        Case "FieldMapMatch"
                            ' Resolved against CustomTable, which was set from ImportEntity just
                            ' above, so field names must match that table's descriptors.
                            LoadDataMapItem(reader, _DataMap, "FieldMap", CType(CustomTable.FieldDescriptors.ToArray, System.ComponentModel.PropertyDescriptor()))
                        Case Else
                            ' Any other element whose name contains "Match" is a parent group:
                            ' "Sales__OrderMatch" loses "Match" to give "Sales__Order", stored
                            ' under key "Sales Order", while the loader gets "Sales__Order" so its
                            ' end test matches the element name.
                            If reader.LocalName.Contains("Match") Then
                                Dim parTbl As String = reader.LocalName.Replace("Match", "")
                                _ParentMatch.Add(parTbl.Replace("__", " "), New List(Of DataMapItem))
                                LoadDataMapItem(reader, CType(_ParentMatch(parTbl.Replace("__", " ")), List(Of DataMapItem)), parTbl)
                            End If
                    End Select
                End If
            Loop Until (reader.NodeType = XmlNodeType.None AndAlso reader.LocalName = "")
        End If
    End Sub

    ''' <summary>
    ''' Resolves each MatchItem's ACTField by DisplayName against the given descriptors; if no name
    ''' matches, ACTField stays Nothing and the item is still added. ACTFieldTable is not read by
    ''' this overload.
    ''' </summary>
    Private Sub LoadDataMapItem(ByVal reader As XmlReader, ByVal MatchList As List(Of DataMapItem), ByVal Type As String, ByVal FDs() As System.ComponentModel.PropertyDescriptor)
        If Not reader.IsEmptyElement Then
            ' Stops on an empty element or end tag named Type & "Match", which is the closing tag
            ' of the group; MatchItem elements are empty but have a different name, so they do not
            ' stop the loop.
            Do
                reader.Read()

                If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "MatchItem" Then
                    Dim dmi As New DataMapItem
                    Dim acc As String = reader.Item("ACTField")

                    For Each FD As System.ComponentModel.PropertyDescriptor In FDs
                        If FD.DisplayName = acc Then
                            dmi.ACTField = FD
                            Exit For
                        End If
                    Next

                    dmi.SourceField = reader.Item("DataSourceField")
                    dmi.DupeCheck = reader.Item("DeDupe")
                    MatchList.Add(dmi)
                End If

            Loop Until Not (Not reader.IsEmptyElement AndAlso reader.NodeType <> XmlNodeType.EndElement) AndAlso reader.LocalName = Type & "Match"
        End If
    End Sub

    ''' <summary>
    ''' Used for parent groups, where each item names its own table in ACTFieldTable, so descriptors
    ''' are looked up per item rather than passed in.
    ''' </summary>
    Private Sub LoadDataMapItem(ByVal reader As XmlReader, ByVal MatchList As List(Of DataMapItem), ByVal Type As String)
        If Not reader.IsEmptyElement Then
            Do
                reader.Read()

                ' On nodes other than elements the attribute lookup returns Nothing; tbl is only
                ' used inside the MatchItem branch below.
                Dim tbl As String = reader.Item("ACTFieldTable")

                If reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "MatchItem" Then
                    ' The table's descriptors come from the entity metadata under ATM, enumerated
                    ' as Field objects, and the stored ACTField is each Field's own
                    ' FieldDescriptor.
                    Dim fields() As System.ComponentModel.PropertyDescriptor = MetadataManager.ATM.ACTEntity(tbl).FieldDescriptors.ToArray

                    Dim dmi As New DataMapItem
                    Dim acc As String = reader.Item("ACTField")

                    For Each FD As Field In fields
                        If FD.DisplayName = acc Then
                            dmi.ACTField = CType(FD.FieldDescriptor, System.ComponentModel.PropertyDescriptor)
                            Exit For
                        End If
                    Next

                    dmi.SourceField = reader.Item("DataSourceField")
                    dmi.DupeCheck = reader.Item("DeDupe")
                    ' Kept so Import can look the table up again through CTM when it builds
                    ' filters for this group.
                    dmi.ACTFieldTable = reader.Item("ACTFieldTable")
                    MatchList.Add(dmi)
                End If

            Loop Until Not (Not reader.IsEmptyElement AndAlso reader.NodeType <> XmlNodeType.EndElement) AndAlso reader.LocalName = Type & "Match"
        End If
    End Sub

#End Region

#Region "Running conversion"
    ''' <summary>
    ''' RecordNumber is the 1-based position of the row about to be processed.
    ''' </summary>
    Public Class RecordImportingEventArgs
        Inherits System.EventArgs
        Public RecordNumber As Long
    End Class
    Public Event RecordImporting(ByVal sender As Object, ByVal e As RecordImportingEventArgs)

    ''' <summary>
    ''' Message arrives already prefixed with the current time and indented with tabs by
    ''' ImportTablesWriteToLog.
    ''' </summary>
    Public Class LogRecordedEventArgs
        Inherits System.EventArgs
        Public Message As String
    End Class
    Public Event LogRecorded(ByVal sender As Object, ByVal e As LogRecordedEventArgs)

    Public Class RecordImportedEventArgs
        Inherits System.EventArgs
        ''' <summary>
        ''' Tells RecordImported handlers what happened to one source row; Added and Updated are
        ''' raised only when at least one field value changed.
        ''' </summary>
        Public Enum ResultsList
            Added
            Updated
            NoFieldsChanged
            NoMainEntityFound
            ErrorRecorded
        End Enum
        Public Results As ResultsList
        Public Row As System.Data.DataRow
    End Class
    Public Event RecordImported(ByVal sender As Object, ByVal e As RecordImportedEventArgs)

    ''' <summary>
    ''' Import the data that has been setup and working so far.
    ''' </summary>
    ''' <param name="NumRecordsToImport">If you supply 0, all records will be imported.  Otherwise enter the number of records to import.</param>
    ''' <param name="SkipIfDupeFound">Skip this row if a dupe is found.</param>
    ''' <remarks></remarks>
    Public Sub Import(ByVal NumRecordsToImport As Long, ByVal SkipIfDupeFound As Boolean)
        ' Each source row goes through the same steps. First the matching contacts, companies and
        ' groups are found, then the custom rows linked to them that match on the dedupe fields. A
        ' new linked row is created if no such row exists. Parent relationship fields and mapped
        ' fields are then written into every selected row. Any exception inside one row is logged
        ' and the loop moves on to the next row.
        Try
            Dim Log As String = ""
            ' Only the first table of the DataSet is imported; the CSV and query loaders both fill
            ' their result into that table.
            ImportTablesWriteToLog(Log, "Beginning Import.  Importing " & DataSet.Tables(0).Rows.Count & " rows.", 0, 0)

            Dim Child As New ArrayList
            Dim Main As New ArrayList
            Dim Parent As New ArrayList

            Dim i As Integer = 0
            For Each dr As DataRow In DataSet.Tables(0).Rows
                Try
                    'First see if we should cancel the import.
                    If Me.CancelImport Then
                        ImportTablesWriteToLog(Log, "Import was cancelled", 0, -1)
                        Exit For
                    End If

                    ' i counts rows before the limit test, so with NumRecordsToImport = 3 rows 1
                    ' to 3 are imported and the loop ends when row 4 gives i = 4.
                    i = i + 1
                    If NumRecordsToImport > 0 AndAlso i > NumRecordsToImport Then
                        'If we only want to import a limited # of records, then bail out when we've reached the limit!
                        ImportTablesWriteToLog(Log, "Stopping early because only the first " & NumRecordsToImport & " were specified to be imported.", 0, -1)
                        Exit For
                    End If

                    ' Raised before any lookup, so handlers can set CancelImport; the flag is
                    ' checked again only at the start of the next row.
                    RaiseEvent RecordImporting(Me, New RecordImportingEventArgs With {.RecordNumber = i})

                    'First, find all the parent records that match the criteria.
                    Dim CL As ContactList = Nothing
                    Dim CML As CompanyList = Nothing
                    Dim GL As GroupList = Nothing
                    Dim OL As OpportunityList = Nothing

                    ImportTablesWriteToLog(Log, "Beginning Import of Row " & i, 1)
                    ' Each list variable is passed ByRef and stays Nothing when its match list
                    ' yields no criteria; OL is never filled here.
                    GetMatchingParentRecords("Contact", ContactMatch, CL, dr, Log)
                    GetMatchingParentRecords("Company", CompanyMatch, CML, dr, Log)
                    GetMatchingParentRecords("Group", GroupMatch, GL, dr, Log)

                    ' A row is only imported when it belongs to at least one found entity;
                    ' otherwise it is reported as NoMainEntityFound below.
                    If Not CL Is Nothing AndAlso CL.Count > 0 OrElse Not CML Is Nothing AndAlso CML.Count > 0 OrElse Not GL Is Nothing AndAlso GL.Count > 0 OrElse Not OL Is Nothing AndAlso OL.Count > 0 Then
                        'Now lets see if we can find any child records that match the same criteria.
                        Dim FoundDupe As Boolean = False
                        ' Keyed by custom row ID, so a row linked to several found entities is
                        ' collected and updated once.
                        Dim Dupes As New Hashtable
                        If Not CL Is Nothing Then
                            For Each EL As Contact In CL
                                FindDupes(FoundDupe, Dupes, EL, dr)
                            Next
                        End If
                        If Not CML Is Nothing Then
                            For Each EL As Company In CML
                                FindDupes(FoundDupe, Dupes, EL, dr)
                            Next
                        End If
                        If Not GL Is Nothing Then
                            For Each EL As Group In GL
                                FindDupes(FoundDupe, Dupes, EL, dr)
                            Next
                        End If
                        If Not OL Is Nothing Then
                        End If

                        If Not FoundDupe Then
                            'If we did not find a dupe, then create a new record in the custom table
                            'for the new row.
                            ImportTablesWriteToLog(Log, "Importing new row", 0)
                            ' The new row is linked to every entity found for this row before
                            ' Update saves it, so later lookups through those entities find it.
                            Dim NewCS As CustomSubEntity = Me.CustomTable.CreateRow()
                            If Not CL Is Nothing AndAlso CL.Count > 0 Then NewCS.SetContacts(CL)
                            If Not CML Is Nothing AndAlso CML.Count > 0 Then NewCS.SetCompanies(CML)
                            If Not GL Is Nothing AndAlso GL.Count > 0 Then NewCS.SetGroups(GL)
                            NewCS.Update()
                            ' Putting the new row into Dupes makes the update loop below write the
                            ' mapped fields into it, the same as into an existing match.
                            Dupes.Add(NewCS.ID, NewCS)
                            ImportTablesWriteToLog(Log, "New record created.  Updating fields.", 0)
                        End If

                        ' A skipped row raises no RecordImported event; it is only logged.
                        If FoundDupe AndAlso SkipIfDupeFound Then
                            'If we found a dupe and the user said to skip it, then don't import it.
                            ImportTablesWriteToLog(Log, "Not importing this row because a duplicate was found.", -1)

                        Else
                            'Cycle through each dupe record found and update the data.
                            For Each csr As CustomSubEntity In Dupes.Values
                                ImportTablesWriteToLog(Log, "Updating record.", 1)

                                ' Tracks whether any field write changed a stored value, which
                                ' decides whether csr.Update is called and which result is
                                ' reported.
                                Dim SomethingChanged As Boolean = False

                                'Start out by filling in the values for each of the parent matches
                                'this will either use the set match criteria, or import new matching records
                                'if they do not exist.
                                For Each pmatch As String In ParentMatch.Keys
                                    Dim matchitem As List(Of DataMapItem) = CType(ParentMatch(pmatch), List(Of DataMapItem))
                                    If matchitem.Count > 0 Then
                                        ImportTablesWriteToLog(Log, "Attempting to find a parent record in the " & pmatch & " table.", 1)
                                        ' The related table comes from the first item's
                                        ' ACTFieldTable; all items of one group are taken to
                                        ' belong to the same table.
                                        Dim PRel As ACTEntity = MetadataManager.CTM.ACTEntity(CType(ParentMatch(pmatch)(0), DataMapItem).ACTFieldTable)
                                        Dim PFs As New ArrayList
                                        For Each mi As DataMapItem In matchitem
                                            ' The descriptor can be a Field, an ACTFieldDescriptor
                                            ' or a DBFieldDescriptor subclass depending on how the
                                            ' item was built or loaded; each branch reaches the
                                            ' underlying descriptor its own way and skips the same
                                            ' listed field type codes.
                                            If CType(mi.ACTField, Object).GetType Is GetType(Field) Then
                                                If CType(CType(CType(mi.ACTField, Field).FieldDescriptor, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType <> CType(10, Act.Framework.Database.FieldDataType) AndAlso _
                                                    CType(CType(CType(mi.ACTField, Field).FieldDescriptor, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType <> CType(12, Act.Framework.Database.FieldDataType) AndAlso _
                                                    CType(CType(CType(mi.ACTField, Field).FieldDescriptor, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType <> CType(11, Act.Framework.Database.FieldDataType) AndAlso _
                                                    CType(CType(CType(mi.ACTField, Field).FieldDescriptor, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType <> CType(10, Act.Framework.Database.FieldDataType) AndAlso _
                                                            CType(CType(CType(mi.ACTField, Field).FieldDescriptor, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType <> CType(5, Act.Framework.Database.FieldDataType) Then

                                                    ' Operation 0 with the row's text value; every
                                                    ' filter added to PFs is passed together to
                                                    ' GetRecords below.
                                                    Dim mFilter As New ComparisonFilterCriteria(CType(CType(CType(mi.ACTField, Field).FieldDescriptor, Object), ACTFieldDescriptor).FieldDescriptor, CType(0, ComparisonFilterCriteria.Operation), GetString(dr, mi.SourceField))
                                                    PFs.Add(mFilter)
                                                    ImportTablesWriteToLog(Log, "Looking for a record in " & pmatch & " table - " & mi.ACTField.DisplayName & " = " & GetString(dr, mi.SourceField), 0)

                                                End If
                                            ElseIf CType(mi.ACTField, Object).GetType Is GetType(ACTFieldDescriptor) Then
                                                If Not CType(CType(mi.ACTField, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType = CType(10, Act.Framework.Database.FieldDataType) AndAlso _
                                                    Not CType(CType(mi.ACTField, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType = CType(12, Act.Framework.Database.FieldDataType) AndAlso _
                                                    Not CType(CType(mi.ACTField, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType = CType(11, Act.Framework.Database.FieldDataType) AndAlso _
                                                    Not CType(CType(mi.ACTField, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType = CType(10, Act.Framework.Database.FieldDataType) AndAlso _
                                                            Not CType(CType(mi.ACTField, Object), ACTFieldDescriptor).FieldDescriptor.ACTFieldType = CType(5, Act.Framework.Database.FieldDataType) Then

                                                    Dim mFilter As New ComparisonFilterCriteria(CType(CType(mi.ACTField, Object), ACTFieldDescriptor).FieldDescriptor, CType(0, ComparisonFilterCriteria.Operation), GetString(dr, mi.SourceField))
                                                    PFs.Add(mFilter)
                                                    ImportTablesWriteToLog(Log, "Looking for a record in " & pmatch & " table - " & mi.ACTField.DisplayName & " = " & GetString(dr, mi.SourceField), 0)

                                                End If
                                            ElseIf mi.ACTField.GetType.IsSubclassOf(GetType(DBFieldDescriptor)) Then
                                                If CType(mi.ACTField, DBFieldDescriptor).ACTFieldType <> CType(10, Act.Framework.Database.FieldDataType) AndAlso _
                                                CType(mi.ACTField, DBFieldDescriptor).ACTFieldType <> CType(12, Act.Framework.Database.FieldDataType) AndAlso _
                                                CType(mi.ACTField, DBFieldDescriptor).ACTFieldType <> CType(11, Act.Framework.Database.FieldDataType) AndAlso _
                                                CType(mi.ACTField, DBFieldDescriptor).ACTFieldType <> CType(10, Act.Framework.Database.FieldDataType) AndAlso _
                                                        CType(mi.ACTField, DBFieldDescriptor).ACTFieldType <> CType(5, Act.Framework.Database.FieldDataType) Then

                                                    Dim mFilter As New ComparisonFilterCriteria(CType(CType(mi.ACTField, Object), DBFieldDescriptor), CType(0, ComparisonFilterCriteria.Operation), GetString(dr, mi.SourceField))
                                                    PFs.Add(mFilter)
                                                    ImportTablesWriteToLog(Log, "Looking for a record in " & pmatch & " table - " & mi.ACTField.DisplayName & " = " & GetString(dr, mi.SourceField), 0)

                                                End If
                                            End If
                                        Next
                                        ' ToArray with an element type gives an Array, which late
                                        ' binding converts to IFilterCriteria() here.
                                        Dim PF() As IFilterCriteria = PFs.ToArray(GetType(IFilterCriteria))

                                        ' Held as Object, so Count, indexing and ID are resolved
                                        ' at run time on whatever GetRecords returns.
                                        Dim CSL As Object = MetadataManager.CTM.ACTEntity(CType(ParentMatch(pmatch)(0), DataMapItem).ACTFieldTable).GetRecords(Nothing, PF)

                                        If Not CSL Is Nothing Then
                                            ImportTablesWriteToLog(Log, "Found " & CSL.Count & " matches.")
                                            If CSL.Count > 0 Then
                                                'FIRST, go through our data relationship and try to match parent/child.
                                                For Each rel As Relationship In Me.CustomTable.Relationships
                                                    ' Relationship field names are compared
                                                    ' case-insensitively with the ParentMatch key, so
                                                    ' the key must equal the child field name apart from
                                                    ' case.
                                                    If LCase(rel.ChildTableFieldName) = LCase(pmatch) Then
                                                        ImportTablesWriteToLog(Log, "Setting field " & rel.ChildTableField.Name & " to " & CSL(0).ID.ToString)
                                                        ' Only the first match is used; its ID is written as
                                                        ' a string, e.g. a second or third match for the
                                                        ' same filters is ignored.
                                                        If UpdateRecord(csr, rel.ChildTableField.Name, CSL(0).ID.ToString) Then SomethingChanged = True
                                                    End If
                                                Next
                                            End If
                                            ImportTablesWriteToLog(Log, "Finished updating parent record " & pmatch & ".", -1)
                                        Else
                                            ImportTablesWriteToLog(Log, "No matching parent records found.", -1)
                                        End If
                                    End If
                                Next

                                ' Runs for each selected row after the parent fields, so both
                                ' kinds of change count towards one Update.
                                For Each dmi As DataMapItem In DataMap
                                    Try
                                        'Now go through the list of datamap items
                                        If Not dmi.ACTField Is Nothing AndAlso dmi.ACTField.Name <> "-None" AndAlso (dmi.ACTField.DisplayName <> "Contact" AndAlso dmi.ACTField.DisplayName <> "Company" AndAlso dmi.ACTField.DisplayName <> "Group" AndAlso dmi.ACTField.DisplayName <> "Opportunity") Then
                                            ' Select Case takes the first matching Case, so Time
                                            ' fields reach the text branch and are written as
                                            ' strings.
                                            Select Case CType(dmi.ACTField, Field).ACTFieldType
                                                Case FieldDataTypes.Character, FieldDataTypes.Time
                                                    Dim v = GetString(dr, dmi.SourceField).ToString
                                                    If UpdateRecord(csr, dmi.ACTField.Name, v) Then SomethingChanged = True
                                                Case FieldDataTypes.Number
                                                    ' The Double is converted to Integer with the
                                                    ' language's round-half-to-even rule, e.g. 2.5
                                                    ' becomes 2 and 3.5 becomes 4; a DBNull source
                                                    ' writes 0.
                                                    Dim v As Object = CType(GetNumber(dr, dmi.SourceField), Integer)
                                                    If UpdateRecord(csr, dmi.ACTField.Name, v) Then SomethingChanged = True
                                                Case FieldDataTypes.Decimal, FieldDataTypes.Currency
                                                    Dim v As Object = CType(GetNumber(dr, dmi.SourceField), Decimal)
                                                    If UpdateRecord(csr, dmi.ACTField.Name, v) Then SomethingChanged = True
                                                Case FieldDataTypes.Date, FieldDataTypes.DateTime, FieldDataTypes.Time
                                                    Dim v As New Date
                                                    ' DBNull gives an empty string, which does not
                                                    ' parse, so a blank or unparseable date leaves the
                                                    ' stored value untouched instead of clearing it.
                                                    If Date.TryParse(dr(dmi.SourceField).ToString, v) Then
                                                        If UpdateRecord(csr, dmi.ACTField.Name, v) Then SomethingChanged = True
                                                    End If
                                                Case FieldDataTypes.YesNo
                                                    ' DBNull writes False; other values go through the
                                                    ' language's Boolean conversion, so text such as
                                                    ' "True" or "False" converts and other text raises
                                                    ' the error caught below.
                                                    Dim v As Object = GetBoolean(dr, dmi.SourceField)
                                                    If UpdateRecord(csr, dmi.ACTField.Name, v) Then SomethingChanged = True
                                            End Select
                                        End If
                                    Catch ex As Exception
                                        ' A failure on one field is logged and the remaining
                                        ' fields of the same row are still written.
                                        ImportTablesWriteToLog(Log, "ERROR updating field " & dmi.ACTField.DisplayName & " from " & dmi.SourceField & ".  " & ex.ToString, 0)
                                    End Try
                                Next

                                ' Added versus Updated is decided by FoundDupe for the whole
                                ' source row, not per record.
                                If SomethingChanged Then
                                    csr.Update()
                                    ImportTablesWriteToLog(Log, "Record Updated", -1)
                                    If Not FoundDupe Then
                                        RaiseEvent RecordImported(Me, New RecordImportedEventArgs With {.Row = dr, .Results = RecordImportedEventArgs.ResultsList.Added})
                                    Else
                                        RaiseEvent RecordImported(Me, New RecordImportedEventArgs With {.Row = dr, .Results = RecordImportedEventArgs.ResultsList.Updated})
                                    End If
                                Else
                                    ImportTablesWriteToLog(Log, "No fields were changed so the record was not updated", -1)
                                    ' Reported for a newly created row too when no mapped value
                                    ' differed from the row's initial values.
                                    RaiseEvent RecordImported(Me, New RecordImportedEventArgs With {.Row = dr, .Results = RecordImportedEventArgs.ResultsList.NoFieldsChanged})
                                End If
                            Next
                            ImportTablesWriteToLog(Log, "Finished Importing Row", -1)
                        End If
                    Else
                        ImportTablesWriteToLog(Log, "No matching records found for this row.", -1)
                        RaiseEvent RecordImported(Me, New RecordImportedEventArgs With {.Row = dr, .Results = RecordImportedEventArgs.ResultsList.NoMainEntityFound})
                    End If

                Catch ex As Exception
                    ' Logs at indent 0, so the next row's messages start from a known indent.
                    ImportTablesWriteToLog(Log, "There was an unexpected error importing data. " & ex.ToString, 0)
                End Try

            Next

        Catch ex As Exception
            ' The Log string is declared inside the Try and is out of scope here, so this call
            ' resolves to an outer Log with WriteToLog and DiagnosticLevel; reaching it ends the
            ' whole import.
            Log.WriteToLog("There was an error importing data.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
    End Sub

    ''' <summary>
    ''' Writes Value only when it differs from the stored value and returns True only then, which
    ''' lets callers skip Update when nothing changed.
    ''' </summary>
    Private Function UpdateRecord(ByVal cse As CustomSubEntity, ByVal FieldName As String, ByVal Value As Object) As Boolean
        Dim cv As Object = cse.Fields(FieldName, True)
        ' Late-bound equality on two Objects, so a stored 5 and an incoming "5" can compare equal
        ' and cause no write.
        If Not cv = Value Then
            cse.Fields(FieldName, True) = Value
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Builds one lookup from every item that has a source column: an equality test on the row's
    ''' value, or when that value is blank a test with operator 101 and value 100. Any of the items
    ''' can fail the match, because all criteria are combined in a single lookup. EntityList is
    ''' ByRef, so the caller's variable receives the lookup result.
    ''' </summary>
    Private Sub GetMatchingParentRecords(ByVal Type As String, ByVal MatchCriteria As List(Of DataMapItem), ByRef EntityList As MutableEntityList, ByVal dr As DataRow, ByVal Log As String)
        Dim Criteria As New ArrayList
        Dim crit As Lookups.Criteria
        Criteria.Clear()
        If MatchCriteria.Count > 0 Then
            For Each mi As DataMapItem In MatchCriteria
                If Not mi.SourceField Is Nothing Then
                    Dim ItemValue As String = GetString(dr, mi.SourceField)
                    crit = Nothing
                    If Type = "Contact" Then
                        If ItemValue <> "" Then
                            ' Logical operator 1 joins this criterion to the next; the last one is
                            ' changed below.
                            crit = New Lookups.Criteria(CType(1, LogicalOperator), 0, 0, MetadataManager.ActFwk.Lookups.GetCriteriaColumn(CType(mi.ACTField, ContactFieldDescriptor)), CType(3, OperatorEnum), ItemValue)
                        Else
                            crit = New Lookups.Criteria(CType(1, LogicalOperator), 0, 0, MetadataManager.ActFwk.Lookups.GetCriteriaColumn(CType(mi.ACTField, ContactFieldDescriptor)), CType(101, OperatorEnum), CType(100, ValueEnum))
                        End If
                    ElseIf Type = "Company" Then
                        If ItemValue <> "" Then
                            crit = New Lookups.Criteria(CType(1, LogicalOperator), 0, 0, MetadataManager.ActFwk.Lookups.GetCriteriaColumn(CType(mi.ACTField, CompanyFieldDescriptor)), CType(3, OperatorEnum), ItemValue)
                        Else
                            crit = New Lookups.Criteria(CType(1, LogicalOperator), 0, 0, MetadataManager.ActFwk.Lookups.GetCriteriaColumn(CType(mi.ACTField, CompanyFieldDescriptor)), CType(101, OperatorEnum), CType(100, ValueEnum))
                        End If
                    ElseIf Type = "Group" Then
                        If ItemValue <> "" Then
                            crit = New Lookups.Criteria(CType(1, LogicalOperator), 0, 0, MetadataManager.ActFwk.Lookups.GetCriteriaColumn(CType(mi.ACTField, GroupFieldDescriptor)), CType(3, OperatorEnum), ItemValue)
                        Else
                            crit = New Lookups.Criteria(CType(1, LogicalOperator), 0, 0, MetadataManager.ActFwk.Lookups.GetCriteriaColumn(CType(mi.ACTField, GroupFieldDescriptor)), CType(101, OperatorEnum), CType(100, ValueEnum))
                        End If
                    ElseIf Type = "Opportunity" Then

                    End If
                    If Not crit Is Nothing Then
                        Criteria.Add(crit)
                        ImportTablesWriteToLog(Log, Type & " Criteria " & mi.ACTField.DisplayName & " = " & ItemValue)
                    End If
                End If
            Next
            If Criteria.Count > 0 Then
                ' The final criterion gets logical operator 0 so that nothing is joined after it;
                ' the others keep operator 1.
                CType(Criteria(Criteria.Count - 1), Lookups.Criteria).LogicalOperator = CType(0, LogicalOperator)

                If Type = "Contact" Then
                    ' The Replace lookups return a result whose Get call with Nothing fills
                    ' EntityList; Opportunity builds no criteria, so it never reaches here.
                    EntityList = MetadataManager.ActFwk.Lookups.LookupContactsReplace(CType(Criteria.ToArray(GetType(ACT.Framework.Lookups.Criteria)), Lookups.Criteria()), True, True).GetContacts(Nothing)
                ElseIf Type = "Company" Then
                    EntityList = MetadataManager.ActFwk.Lookups.LookupCompaniesReplace(CType(Criteria.ToArray(GetType(ACT.Framework.Lookups.Criteria)), Lookups.Criteria())).GetCompanies(Nothing)
                ElseIf Type = "Group" Then
                    EntityList = MetadataManager.ActFwk.Lookups.LookupGroupsReplace(CType(Criteria.ToArray(GetType(ACT.Framework.Lookups.Criteria)), Lookups.Criteria())).GetGroups(Nothing)
                ElseIf Type = "Opportunity" Then
                End If

                ' Logged at the current indent without changing it, since the indent parameters
                ' are left at their defaults.
                ImportTablesWriteToLog(Log, "Found " & EntityList.Count & " matching " & Type & ".")
            Else
                'User has not set up criteria to match parent records!
                ImportTablesWriteToLog(Log, "Found no matching " & Type & ".")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds to Dupes every custom row linked to Entity that agrees with the source row on the
    ''' DupeCheck fields, and sets DupeFound when it adds one. Returns the same Hashtable it was
    ''' given, so callers can ignore the result.
    ''' </summary>
    Private Function FindDupes(ByRef DupeFound As Boolean, ByVal Dupes As Hashtable, ByVal Entity As MutableEntity, ByVal DataRow As DataRow) As Hashtable

        Dim po As CustomEntityList(Of CustomSubEntity) = Nothing
        ' Picks the GetRows overload that matches the entity's kind; an Opportunity leaves po as
        ' Nothing and adds no rows.
        If Entity.GetType.IsAssignableFrom(GetType(Contact)) Then
            po = CustomTable.GetRows(CType(Entity, Contact), Nothing)
        ElseIf Entity.GetType.IsAssignableFrom(GetType(Company)) Then
            po = CustomTable.GetRows(CType(Entity, Company), Nothing)
        ElseIf Entity.GetType.IsAssignableFrom(GetType(Group)) Then
            po = CustomTable.GetRows(CType(Entity, Group), Nothing)
        ElseIf Entity.GetType.IsAssignableFrom(GetType(Opportunity)) Then
        End If

        If Not po Is Nothing Then
            For Each csr As CustomSubEntity In po
                ' A row already collected through another entity is not checked again.
                If Not Dupes.ContainsKey(csr.ID) Then
                    Dim DupeCriteriaFound As Boolean = False
                    Dim NoMatch As Boolean = False
                    Dim MatchingCriteria As New ArrayList

                    For Each dmi As DataMapItem In DataMap
                        If dmi.DupeCheck AndAlso Not dmi.ACTField Is Nothing Then
                            DupeCriteriaFound = True
                            ' A dedupe field that is blank on the stored row neither matches nor
                            ' mismatches, so it is left out of the test.
                            If Not dmi.ACTField.GetValue(csr) Is Nothing AndAlso (dmi.ACTField.GetValue(csr).ToString <> "") Then
                                If dmi.ACTField.GetValue(csr).ToString <> DataRow.Item(dmi.SourceField).ToString Then
                                    NoMatch = True
                                Else
                                    MatchingCriteria.Add(dmi.ACTField.DisplayName & " = " & DataRow.Item(dmi.SourceField).ToString)
                                End If
                            End If
                        End If
                    Next

                    ' Duplicate only if at least one dedupe field is mapped and none differ. For
                    ' example, with dedupe on Name and Code, a stored row with Name "A" and a
                    ' blank Code matches a source row with Name "A" whatever its Code. A row whose
                    ' dedupe fields are all blank also counts.
                    If DupeCriteriaFound AndAlso Not NoMatch Then
                        'We found a dupe!
                        Dim DupeMessage As String = "Found duplicate " & CustomTable.DisplayName & " by"
                        For Each c As String In MatchingCriteria
                            DupeMessage = DupeMessage & ", " & c
                        Next
                        ' An empty string is passed for the ByRef log argument; output goes only
                        ' to the LogRecorded event.
                        ImportTablesWriteToLog("", DupeMessage)
                        DupeFound = True
                        Dupes.Add(csr.ID, csr)
                    End If
                End If
            Next
        End If

        Return Dupes
    End Function

    ''' <summary>
    ''' Retrieves a String object from the data provided.  If the object is dbnull, then an empty string is returned.
    ''' </summary>
    Private Function GetString(ByVal dr As DataRow, ByVal Column As String) As String
        ' Non-null values go through the language's String conversion, so a numeric column value
        ' such as 12 becomes "12".
        Dim Obj As Object = dr(Column)
        If Obj Is DBNull.Value Then Return ""
        Return CType(Obj, String)
    End Function

    ''' <summary>
    ''' Retrieves a numeric object from the data provided.  If the object is dbnull, then 0 is returned.
    ''' </summary>
    Private Function GetNumber(ByVal dr As DataRow, ByVal Column As String) As Double
        ' A text value such as "12.5" converts through the language's Double conversion; text that
        ' is not numeric raises, which the caller's per-field Catch logs.
        Dim Obj As Object = dr(Column)
        If Obj Is DBNull.Value Then Return 0
        Return CType(Obj, Double)
    End Function

    ''' <summary>
    ''' Retrieves a date object from the data provided.  If the object is dbnull, then an empty string is converted to a date.
    ''' </summary>
    Private Function GetDate(ByVal dr As DataRow, ByVal Column As String) As DateTime
        Dim Obj As Object = dr(Column)
        If Obj Is DBNull.Value Then Return CType("", DateTime)
        Return CType(Obj, DateTime)
    End Function

    ''' <summary>
    ''' Retrieves a boolean object from the data provided.  If the object is dbnull, then false is returned.
    ''' </summary>
    Private Function GetBoolean(ByVal dr As DataRow, ByVal Column As String) As Boolean
        ' DBNull gives False, so a missing value writes False rather than leaving the field as it
        ' was.
        Dim Obj As Object = dr(Column)
        If Obj Is DBNull.Value Then Return False
        Return CType(Obj, Boolean)
    End Function

#End Region

#Region "CSV Support"
    ''' <summary>
    ''' Tries the Jet text driver first: Data Source is the file's folder and the file name is used
    ''' as the table name, with HDR=Yes so the first line gives the column names. In both paths the
    ''' resulting table is named after the full file path.
    ''' </summary>
    Public Function ReadCSVintoDataSet(ByVal strFileName As String) As DataSet
        Dim strConnString As String

        ' Create connection string to the text file. The directory the text file is contained in is the DefaultDir
        strConnString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" _
           & System.IO.Path.GetDirectoryName(strFileName) & "\;Extended Properties=""text;HDR=Yes;FMT=Delimited"""

        Try
            ' Mono has no OLE DB; an OleDb object made there ends the program when it is finalized.
            If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New PlatformNotSupportedException()
            ' Open a connection.
            Dim objConn As New System.Data.OleDb.OleDbConnection(strConnString)

            ' The SELECT statement is dependent on the name
            ' of the textfile.
            Dim objDataAdapter As New System.Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & System.IO.Path.GetFileName(strFileName) & "]", objConn)

            ' Fill opens and closes the connection itself, so no explicit Open or Close is needed
            ' here.
            Dim objDataSet As New DataSet("CSV")
            objDataAdapter.Fill(objDataSet, strFileName)
            Return objDataSet
        Catch ex As Exception When System.IO.File.Exists(strFileName)
            ' Without the Jet text driver (as on Mono) the file is read here instead, the first
            ' line naming the columns and empty values read as nulls, as the driver reads them.
            Try
                ' This path is reached only when the file exists; otherwise the outer Catch
                ' reports the driver's error.
                Dim objDataSet As New DataSet("CSV")
                Dim tbl As DataTable = objDataSet.Tables.Add(strFileName)
                Using parser As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFileName)
                    parser.SetDelimiters(",")
                    parser.HasFieldsEnclosedInQuotes = True
                    ' The first record becomes the column names; columns added this way hold
                    ' strings, so every later value is text.
                    For Each col As String In parser.ReadFields
                        tbl.Columns.Add(col)
                    Next
                    Do Until parser.EndOfData
                        Dim row As DataRow = tbl.NewRow
                        Dim values() As String = parser.ReadFields
                        ' Extra values are dropped and missing ones stay DBNull. With headers
                        ' "a,b" and the line "1,,3", a is "1", b stays DBNull and "3" is ignored.
                        For c As Integer = 0 To Math.Min(values.Length, tbl.Columns.Count) - 1
                            If values(c) <> "" Then row(c) = values(c)
                        Next
                        tbl.Rows.Add(row)
                    Loop
                End Using
                Return objDataSet
            Catch ex2 As Exception
                Throw New Exception("Could not load CSV file.  " & ex2.Message)
            End Try
        Catch ex As Exception
            ' Wraps the driver's or file system's error message, so callers see one kind of
            ' exception for any load failure.
            Throw New Exception("Could not load CSV file.  " & ex.Message)
        End Try
    End Function

    Public Sub LoadDataFromCSV(ByVal FileName As String)
        ' Replaces the DataSet that Import reads; the map lists are left as they are, so their
        ' SourceField names must match the new column names.
        Me.DataSet = Me.ReadCSVintoDataSet(FileName)
    End Sub
#End Region

#Region "SQL Support"
    ' SQL Support
    Public Sub LoadDataFromQuery(ByVal ConnectionString As String, ByVal SelectStatement As String)
        'Make a new data table using the query supplied
        Try
            ' The connection string and SelectStatement go straight to the OLE DB provider; an
            ' invalid connection string raises here, before DataSet is touched.
            Dim DBC As New System.Data.OleDb.OleDbConnection(ConnectionString)
            Dim DBA As New System.Data.OleDb.OleDbDataAdapter(SelectStatement, DBC)

            ' DataSet is replaced before Fill, so if the query fails the helper is left holding a
            ' new, empty DataSet.
            Me.DataSet = New DataSet
            DBA.Fill(DataSet)
        Catch ex As ArgumentException
            ' Both handlers rethrow the original exception unchanged.
            Throw
        Catch ex As Exception
            Throw
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Sets the current indent level or modifies the current indent level, adds it to the import log variable, and raises the import log write event.
    ''' </summary>
    ''' <param name="Log"></param>
    ''' <param name="msg"></param>
    ''' <param name="ModifyIndent">Add 1 to increment the indent level.  Set to -1 to decrement the indent level.</param>
    ''' <param name="SetIndent">If specified, set the indent level to a specific number.  When specified, this overrides the ModifyIndent paramter.</param>
    ''' <remarks></remarks>
    Private Sub ImportTablesWriteToLog(ByRef Log As String, ByVal msg As String, Optional ByVal ModifyIndent As Integer = 0, Optional ByVal SetIndent As Integer = -1)
        ' A Static local in an instance method persists between calls for this instance, so
        ' indentation carries from one message to the next across rows.
        Static Indent As Integer

        ' SetIndent = -1 is the default and means "keep the current indent"; any other value
        ' replaces it before the message is written.
        If Not SetIndent = -1 Then
            Indent = SetIndent
        End If

        ' Each indent level prepends one tab, e.g. indent 2 gives two tabs before the message
        ' text.
        For i As Integer = 0 To Indent - 1
            msg = vbTab & msg
        Next

        ' The timestamp is added after the tabs, so the indentation appears between " - " and the
        ' text.
        msg = Now.ToString & " - " & msg
        RaiseEvent LogRecorded(Me, New LogRecordedEventArgs With {.Message = msg})

        ' ModifyIndent is applied after writing, so a message logged with +1 stays at the old
        ' depth and the messages after it are indented one step more.
        Indent += ModifyIndent
    End Sub

    ''' <summary>
    ''' One mapping entry: SourceField names a column in the DataSet table, ACTField is the target
    ''' or criterion field, ACTFieldTable names the related table for parent matches, and DupeCheck
    ''' marks fields FindDupes compares.
    ''' </summary>
    Public Class DataMapItem
        Public Property SourceField() As String
        Public Property ACTFieldTable() As String
        Public Property ACTField() As System.ComponentModel.PropertyDescriptor
        Public Property DupeCheck() As Boolean
    End Class

End Class
