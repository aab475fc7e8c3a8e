' Stores the designer's metadata in one XML file: relationships between tables, relationship
' calculations, custom and main entity field settings, layouts, templates and scripts. A second,
' per-user XML holds grid columns, groups and filters. The table, layout and script managers are
' created on first use and each is given this instance, so the load and save routines can walk
' their collections. LoadMetaData first restores a backup when the main file is too small or
' missing, then Load cleans the text and Deserialize sends each XML element to the matching
' object. Save makes a backup copy, calls Serialize, and copies the backup back if writing fails.
' Personal settings look up relationships and custom tables by name, so they only apply to items
' already loaded from the metadata. The activation region sets the serial number and edition that
' the edition and feature checks read.
Imports Act.Framework.MutableEntities

Imports Act.Framework
Imports Act.Framework.Core
Imports Act.Framework.ComponentModel
Imports Act.Framework.ComponentModel.Core
Imports Act.Framework.Everything
Imports Act.Framework.SynchronizationElements
Imports Act.UI
Imports Act.UI.Core
Imports Act.UI.Everything
Imports Act.UI.Widgets

Imports Act.Data
Imports Act.Shared.Collections
Imports Act.UI.PickList

Imports System.Text
Imports System.IO
Imports System.Xml

Imports WelvoVia.Designer.Layout

Public Class MetaDataManager

    ''' <summary>
    ''' May be Nothing; Activate treats a Nothing UI as a run without an interface and grants a
    ''' fixed edition.
    ''' </summary>
    Private _ActUI As ActApplication
    ''' <summary>
    ''' Created on first read of ATM and then reused, so every caller shares one table manager that
    ''' holds a reference back to this instance.
    ''' </summary>
    Private _ATM As ACTTableManager
    Private _CTM As CustomTableManager
    Private _LayoutManager As Layout.LayoutManager
    ''' <summary>
    ''' Created up front, so Relationships is never Nothing. The list order is the order used for
    ''' saving, for grid data and for GetRelationship lookups.
    ''' </summary>
    Private _Relationships As New List(Of Relationship)
    ''' <summary>
    ''' Stays Nothing until the Calculations property first runs, so code in this class reads it
    ''' through that property.
    ''' </summary>
    Private _Calculations As List(Of Calculation)
    Private _ScriptManager As Scripting.ScriptManager

    Private _ActFwk As ActFramework
    ''' <summary>
    ''' Holds Nothing until Activate or SetSerialNumber assigns it.
    ''' </summary>
    Private _SerialNumber As String
    ''' <summary>
    ''' Holds Nothing until Activate or SetEdition assigns it; until then every IsXxxEdition check
    ''' and ContainsFeature return False.
    ''' </summary>
    Private _Edition As String

    Public Sub New(ByVal ActFwk As ActFramework, ByVal ActUI As ActApplication)
        _ActFwk = ActFwk
        _ActUI = ActUI
    End Sub

    Public ReadOnly Property ActFwk() As ActFramework
        Get
            Return _ActFwk
        End Get
    End Property
    Public ReadOnly Property ActUI() As ActApplication
        Get
            Return _ActUI
        End Get
    End Property
    ''' <summary>
    ''' Builds the manager on first access, passing this instance so it can reach back to the
    ''' framework and to other managers.
    ''' </summary>
    Public ReadOnly Property ATM() As ACTTableManager
        Get
            If _ATM Is Nothing Then
                _ATM = New ACTTableManager(Me)
            End If
            Return _ATM
        End Get
    End Property
    Public ReadOnly Property CTM() As CustomTableManager
        Get
            If _CTM Is Nothing Then
                _CTM = New CustomTableManager(Me)
            End If
            Return _CTM
        End Get
    End Property
    Public ReadOnly Property LayoutManager() As Layout.LayoutManager
        Get
            If _LayoutManager Is Nothing Then
                _LayoutManager = New Layout.LayoutManager(Me)
            End If
            Return _LayoutManager
        End Get
    End Property
    ''' <summary>
    ''' The setter can replace the script manager. Assigning Nothing makes the next read build a new
    ''' one from ActFwk and ActUI.
    ''' </summary>
    Public Property ScriptManager() As Scripting.ScriptManager
        Get
            If _ScriptManager Is Nothing Then
                _ScriptManager = New Scripting.ScriptManager(Me.ActFwk, Me.ActUI, Me)
            End If
            Return _ScriptManager
        End Get
        Set(ByVal value As Scripting.ScriptManager)
            _ScriptManager = value
        End Set
    End Property

    Public ReadOnly Property SerialNumber() As String
        Get
            Return _SerialNumber
        End Get
    End Property
    Public ReadOnly Property Edition() As String
        Get
            Return _Edition
        End Get
    End Property

    ''' <summary>
    ''' Creates the list on first read, so callers never receive Nothing.
    ''' </summary>
    Public ReadOnly Property Calculations() As List(Of Calculation)
        Get
            If _Calculations Is Nothing Then _Calculations = New List(Of Calculation)
            Return _Calculations
        End Get
    End Property
    Public Sub AddCalculation(ByVal c As Calculation)
        Me.Calculations.Add(c)
    End Sub
    ''' <summary>
    ''' List.Remove removes only the first matching reference and does nothing when the item is
    ''' absent.
    ''' </summary>
    Public Sub DeleteCalculation(ByVal c As Calculation)
        Me.Calculations.Remove(c)
    End Sub
    ''' <summary>
    ''' Linear search in insertion order; returns the first calculation with an equal name, or
    ''' Nothing when none matches.
    ''' </summary>
    Public Function GetCalculation(ByVal Name As String) As Calculation
        For Each c As Calculation In Me.Calculations
            If c.Name = Name Then Return c
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Matches on reference identity (Is), so the caller must pass the same CustomTable instance
    ''' that the relationships hold. Calculations with no relationship are skipped, and the result
    ''' is an empty list when nothing matches.
    ''' </summary>
    Public Function GetCalculations(ByVal CustomTable As CustomTable) As List(Of Calculation)
        Dim results As New List(Of Calculation)
        For Each Calc As Calculation In Calculations
            If Not Calc Is Nothing AndAlso Not Calc.Relationship Is Nothing Then
                If Calc.Relationship.ParentTable Is CustomTable OrElse Calc.Relationship.ChildTable Is CustomTable Then
                    results.Add(Calc)
                End If
            End If
        Next
        Return results
    End Function

    ''' <summary>
    ''' Shorthand for a full save: custom entities, main entities and scripts are included. The
    ''' empty lists mean no filter on custom tables and calculations, and no templates or layouts
    ''' are written.
    ''' </summary>
    Public Sub Save(ByVal FileName As String, ByVal Description As String)
        Save(FileName, Description, True, True, True, New ArrayList, New ArrayList, New ArrayList)
    End Sub

    ''' <summary>
    ''' Flow: copy the current file to Filename.bak, write the new XML, then copy the result to
    ''' Globals.BackupFile. If writing fails, the user is warned and the .bak copy is put back.
    ''' </summary>
    Public Sub Save(ByVal Filename As String, ByVal Description As String, ByVal IncludeCustomEntities As Boolean, ByVal IncludeMainEntities As Boolean, ByVal IncludeGlobalACTScripts As Boolean, ByVal CustomEntitiesToSave As ArrayList, ByVal TemplatesToSave As ArrayList, ByVal LayoutsToSave As ArrayList)
        Try
            ' FileInfo.Length throws when the file does not exist; the empty Catch below absorbs
            ' this, so a first save simply has no .bak.
            Dim fi As New System.IO.FileInfo(Filename)
            ' An empty file is not copied, so a zero-length file never overwrites a .bak made by
            ' an earlier save.
            If fi.Length > 0 Then
                System.IO.File.Copy(Filename, Filename & ".bak", True)
            End If
        Catch ex As Exception

        End Try
        Try
            Serialize(Filename, Description, IncludeCustomEntities, IncludeMainEntities, IncludeGlobalACTScripts, CustomEntitiesToSave, TemplatesToSave, LayoutsToSave)
            ' This copy runs only after Serialize succeeds. LoadMetaData tries this file first
            ' when the main metadata file is missing.
            System.IO.File.Copy(Filename, Globals.BackupFile, True)
        Catch ex As Exception
            Log.WriteToLog("There was an error saving the changes that you made to the layouts folder.  Please make sure that your database is shared correctly and try again.", ex, Log.DiagnosticLevel.ErrorLog, 3, False)
            MsgBox("There was an error saving the changes that you made to the layouts folder.  Please make sure that your database is shared correctly and try again.", MsgBoxStyle.Critical, "Problem Saving")
            Try
                ' If no .bak was made on this call, an older .bak from an earlier save, if one
                ' exists, is what gets copied back. A missing .bak is ignored.
                System.IO.File.Copy(Filename & ".bak", Filename, True)
            Catch
            End Try
        End Try
    End Sub
    Private Sub Serialize(ByVal Filename As String, ByVal Description As String, ByVal IncludeCustomEntities As Boolean, ByVal IncludeMainEntities As Boolean, ByVal IncludeGlobalACTScripts As Boolean, ByVal CustomEntitiesToSave As ArrayList, ByVal TemplatesToSave As ArrayList, ByVal LayoutsToSave As ArrayList)
        ' Opening the writer on a file name creates or truncates the file at once, which is why
        ' Save copies it to .bak before calling this.
        Dim XMLFile As XmlTextWriter = New XmlTextWriter(Filename, System.Text.Encoding.UTF8)
        Try
        XMLFile.WriteStartDocument()
        XMLFile.WriteStartElement("MetadataManager")
        ' Records the running assembly's version as text; Deserialize does not read it back.
        XMLFile.WriteAttributeString("Version", GetType(MetaDataManager).Assembly.GetName.Version.ToString)
        XMLFile.WriteAttributeString("Description", Description)
        ' The Boolean is converted implicitly to "True" or "False", which Boolean.TryParse in
        ' Deserialize accepts.
        XMLFile.WriteAttributeString("ShowNavBarGroups", Globals.ShowNavBarGroups)
        ' The personal-settings XML is HTML-encoded before it goes into an attribute; Deserialize
        ' reverses this with HtmlDecode.
        XMLFile.WriteAttributeString("DefaultPersonalSettings", System.Web.HttpUtility.HtmlEncode(Globals.DefaultPersonalSettings))

        If IncludeCustomEntities Then
            ' Relationships are written whenever custom entities are included;
            ' CustomEntitiesToSave does not filter them.
            For Each R As Relationship In Me.Relationships
                R.Serialize(XMLFile)
            Next

            For Each C As Calculation In Me.Calculations
                ' An empty filter writes every calculation. Otherwise a calculation is written
                ' only if its relationship's parent or child table name is in the list. For
                ' example, with the list {"Orders"}, a calculation on an Orders-to-Contact
                ' relationship is written, and a calculation with no relationship is skipped.
                If CustomEntitiesToSave.Count = 0 OrElse (Not C.Relationship Is Nothing AndAlso (CustomEntitiesToSave.Contains(C.Relationship.ParentTableName) OrElse CustomEntitiesToSave.Contains(C.Relationship.ChildTableName))) Then
                    C.Serialize(XMLFile)
                End If
            Next

            For Each C As CustomTable In CTM.CustomTables
                ' With an empty filter every custom table is written; otherwise only tables whose
                ' names are listed.
                If CustomEntitiesToSave.Count = 0 OrElse CustomEntitiesToSave.Contains(C.Name) Then
                    C.Serialize(XMLFile)
                End If
            Next
        End If

        If IncludeMainEntities Then
            ' Main entities are written in full; no name filter applies to them.
            For Each T As ACTTable In ATM.ACTEntities
                T.Serialize(XMLFile)
            Next
        End If

        Dim filebytes() As Byte
        Dim filestring As String
        Dim outstring As String
        ' Each template file is read as raw bytes and stored as a Base64 attribute with only its
        ' file name, so the folder is dropped. A missing template makes GetFileAsBytes throw,
        ' which ends the save in Save's Catch.
        For Each s As String In TemplatesToSave
            filebytes = GetFileAsBytes(s)
            filestring = Convert.ToBase64String(filebytes)

            XMLFile.WriteStartElement("Template")
            XMLFile.WriteAttributeString("Filename", System.IO.Path.GetFileName(s))
            XMLFile.WriteAttributeString("Template", filestring)
            XMLFile.WriteEndElement()
        Next

        Dim layoutstring As String
        Dim streamreader As System.IO.StreamReader
        Dim extension As String
        Dim type As String
        ' Layout paths that do not exist are skipped silently, unlike templates.
        For Each s As String In LayoutsToSave
            If System.IO.File.Exists(s) Then
                streamreader = New System.IO.StreamReader(s)
                layoutstring = streamreader.ReadToEnd()
                streamreader.Close()

                ' Any extension outside the four handled below leaves the type as "?".
                type = "?"
                extension = System.IO.Path.GetExtension(s)
                Select Case extension
                    Case ".cly"
                        type = "Contact"
                    Case ".aly"
                        type = "Company"
                    Case ".gly"
                        type = "Group"
                    Case ".oly"
                        type = "Opportunity"
                End Select

                ' The layout is decoded as text by StreamReader, then re-encoded as UTF-8 before
                ' Base64, so the stored bytes are always UTF-8.
                outstring = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(layoutstring))
                XMLFile.WriteStartElement("Layout")
                XMLFile.WriteAttributeString("Type", type)
                XMLFile.WriteAttributeString("Layout", outstring)
                XMLFile.WriteAttributeString("Filename", System.IO.Path.GetFileName(s))
                XMLFile.WriteEndElement()
            End If
        Next


        If IncludeGlobalACTScripts Then
            Me.ScriptManager.Serialize(XMLFile)
        End If

        ' Closes the MetadataManager root; every entity, template, layout and script element above
        ' is its child.
        XMLFile.WriteEndElement()
        XMLFile.WriteEndDocument()
        XMLFile.Flush()
        Finally
        ' Runs even when writing throws, so the file handle is released before Save tries to copy
        ' the .bak back over this file.
        XMLFile.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the file in chunks of 1025 bytes, appends each chunk to an ArrayList, and trims the
    ''' last chunk to the count actually read. For a 2500-byte file the reads return 1025, 1025 and
    ''' 450; the last buffer is cut to 450 elements, giving 2500 bytes in total.
    ''' </summary>
    Private Function GetFileAsBytes(ByVal Filename As String) As Byte()
        Dim fi As New System.IO.FileInfo(Filename)
        Dim filestream As System.IO.FileStream = fi.OpenRead
        ' A VB upper bound of 1024 gives 1025 elements, which is why the loop below compares
        ' against 1025.
        Dim buffer(1024) As Byte
        Dim contents As New ArrayList
        Dim numread As Integer
        numread = 0
        numread = filestream.Read(buffer, 0, buffer.Length)
        ' A full chunk means more data may follow; a shorter read is treated as the end of the
        ' file.
        While numread = 1025
            contents.AddRange(buffer)
            Array.Clear(buffer, 0, buffer.Length)
            numread = filestream.Read(buffer, 0, buffer.Length)
        End While
        ' ReDim to numread - 1 keeps exactly numread bytes. When the last read returns 0 this
        ' becomes an empty array, so an exact multiple of 1025 adds nothing extra.
        ReDim Preserve buffer(numread - 1)
        contents.AddRange(buffer)
        filestream.Close()
        ' The ArrayList holds boxed bytes; ToArray with the Byte type turns them back into a Byte
        ' array.
        Return contents.ToArray(GetType(Byte))
    End Function


    ''' <summary>
    ''' Returns False only when an exception reaches the outer Catch, such as a failed copy in the
    ''' fallback branch. Load logs its own parse errors, so True does not guarantee that anything
    ''' was read, and True is also returned when no file or backup exists.
    ''' </summary>
    Public Function LoadMetaData() As Boolean
        Try
            If System.IO.File.Exists(Globals.MetadataFile) Then
                Try
                    Dim fi As New System.IO.FileInfo(Globals.MetadataFile)
                    ' A file under 100 bytes is treated as damaged and replaced by its .bak when
                    ' one exists. Otherwise the small file is still loaded as it is.
                    If fi.Length < 100 Then
                        If System.IO.File.Exists(Globals.MetadataFile & ".bak") Then
                            Log.WriteToLog("There was a problem with the metadata file.  Attempting to use a backup", Log.DiagnosticLevel.WarningLog)
                            System.IO.File.Copy(Globals.MetadataFile & ".bak", Globals.MetadataFile, True)
                        End If
                    End If
                Catch ex As Exception
                    Log.WriteToLog("There was a problem loading the metadata file, or restoring the backup.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
                Log.WriteToLog("Loading metadata: " & Globals.MetadataFile, Log.DiagnosticLevel.InfoLog)
                Load(Globals.MetadataFile)

            Else
                Log.WriteToLog("Cannot find XML File.  Looking for backup", Log.DiagnosticLevel.InfoLog)
                ' When the main file is missing, the fallbacks are tried in this order:
                ' Globals.BackupFile, then the same path without ".draravan", then the newest .xml
                ' file in the metadata folder whose path contains "Metadata.draravan".
                If System.IO.File.Exists(Globals.BackupFile) Then
                    ' No overwrite flag is needed because this branch runs only when the main file
                    ' does not exist.
                    System.IO.File.Copy(Globals.BackupFile, Globals.MetadataFile)
                    Load(Globals.MetadataFile)
                ElseIf System.IO.File.Exists(Globals.BackupFile.Replace(".draravan", "")) Then
                    System.IO.File.Copy(Globals.BackupFile.Replace(".draravan", ""), Globals.MetadataFile)
                    Load(Globals.MetadataFile)
                Else
                    ' Last fallback: the newest .xml file in the metadata folder whose path
                    ' contains the base name is chosen.
                    Dim DirectoryName As String = System.IO.Path.GetDirectoryName(Globals.MetadataFile)
                    Dim col As New Hashtable
                    For Each f As String In System.IO.Directory.GetFiles(DirectoryName)
                        If f.Contains("Metadata.draravan") AndAlso System.IO.Path.GetExtension(f) = ".xml" Then
                            ' The Hashtable maps each candidate path to its last write time.
                            col.Add(f, System.IO.File.GetLastWriteTime(f))
                        End If
                    Next
                    If col.Count > 0 Then
                        Dim sLastFile As String = ""
                        Dim LastModified As Date = Date.MinValue
                        ' Keeps the file with the latest write time. Hashtable order is
                        ' unspecified, but the strict greater-than picks the newest file whatever
                        ' the order; only ties depend on order.
                        For Each s As String In col.Keys
                            If Date.Parse(col.Item(s)) > LastModified Then
                                sLastFile = s
                                LastModified = col.Item(s)
                            End If
                        Next
                        If sLastFile.Length > 0 Then
                            ' The target is built from the folder plus a fixed file name, while
                            ' Load below reads Globals.MetadataFile.
                            System.IO.File.Copy(sLastFile, DirectoryName & "\Metadata.draravan.xml", True)
                            Load(Globals.MetadataFile)
                        End If

                        ' Every candidate, including the one just copied, is deleted afterwards,
                        ' so only the copy remains.
                        For Each s As String In col.Keys
                            System.IO.File.Delete(s)
                        Next
                    End If
                End If
            End If


        Catch ex As Exception
            Log.WriteToLog("There was an error loading the metadata.", ex, Log.DiagnosticLevel.ErrorLog)
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Reads the whole file and removes U+0001 characters before parsing; XML 1.0 forbids that
    ''' control character and the reader would throw on it. Errors are logged, not rethrown.
    ''' </summary>
    Private Sub Load(ByVal Filename As String)
        Try
            Dim srIn As New System.IO.StreamReader(Filename)
            Dim s As String = srIn.ReadToEnd()
            srIn.Close()
            s = s.Replace(ChrW(1), "")
            Deserialize(s)
        Catch ex As Exception
            Log.WriteToLog("There was an error loading the metadata.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
    End Sub
    ''' <summary>
    ''' A single forward pull loop that dispatches on element name. Items are appended to the
    ''' existing Relationships and Calculations lists and nothing is cleared first, so loading twice
    ''' duplicates them.
    ''' </summary>
    Private Sub Deserialize(ByVal XMLString As String)
        Dim settings As New XmlReaderSettings()
        ' Create the XmlReader object.
        Dim Reader As XmlReader = XmlReader.Create(New StringReader(XMLString), settings)
        Dim NodeName As String
        Dim bShowNavBarGroups As Boolean
        Dim CT As CustomTable
        ' The loop ends once Read has moved past the last node, where NodeType is None and
        ' LocalName is empty.
        Do
            Reader.Read()
            If Reader.NodeType = XmlNodeType.Element Then
                NodeName = Reader.LocalName
                Select Case NodeName
                    Case "MetadataManager"
                        ' If the attribute is missing or not a Boolean, Globals.ShowNavBarGroups
                        ' keeps its current value.
                        If Boolean.TryParse(Reader.Item("ShowNavBarGroups"), bShowNavBarGroups) Then
                            Globals.ShowNavBarGroups = bShowNavBarGroups
                        End If
                        Globals.DefaultPersonalSettings = System.Web.HttpUtility.HtmlDecode(Reader.Item("DefaultPersonalSettings"))
                    Case "Table"
                        Dim sCT As String = Reader.Item("Name")
                        ' Table definitions come from CTM, not from this file. Settings apply only
                        ' to a custom table that already exists, and other table names are
                        ' skipped.
                        CT = Me.CTM.CustomTable(sCT)
                        If Not CT Is Nothing Then
                            CT.Deserialize(Reader)
                        End If
                    Case "Relationship"
                        ' The relationship is built from the element's attributes first and only
                        ' then checked for keeping.
                        Dim R As New Relationship(Me, Reader)
                        ' AndAlso binds tighter than OrElse. A relationship is dropped if its
                        ' parent is neither a custom table nor one of the five main entity names,
                        ' or if it has no child table. For example, a "Contact" parent with an
                        ' existing child is kept, while a parent "Orders" with no such custom
                        ' table is dropped.
                        If Me.CTM.CustomTable(R.ParentTableName) Is Nothing AndAlso R.ParentTableName <> "Contact" AndAlso R.ParentTableName <> "Company" AndAlso R.ParentTableName <> "Group" AndAlso R.ParentTableName <> "Activity" AndAlso R.ParentTableName <> "Opportunity" OrElse R.ChildTable Is Nothing Then
                            'Only add the relationship if the parent table can be found and the child table exists.
                        Else
                            Me.Relationships.Add(R)
                        End If
                    Case "RelationshipCalculation"
                        ' Calculations are added without any check that their relationship was
                        ' loaded.
                        Dim R As New Calculation(Me)
                        R.Deserialize(Reader)
                        Me.Calculations.Add(R)
                    Case "MainEntity"
                        Dim sTable As String = Reader.Item("Name")
                        ' The attribute text is converted implicitly to EntityTypes.
                        Dim eEntityType As EntityTypes = Reader.Item("EntityType")
                        ' Reads until the closing MainEntity tag. Each Field element is applied to
                        ' the field descriptor of the same name on that entity, and unknown fields
                        ' or entity types are passed over.
                        Do
                            Reader.Read()
                            Select Case Reader.LocalName
                                Case "Field"
                                    Dim sFieldName As String = Reader.Item("Name")
                                    If Not Me.ATM(eEntityType) Is Nothing Then
                                        Dim fd As Field = Me.ATM(eEntityType).FieldDescriptor(sFieldName)
                                        If Not fd Is Nothing Then
                                            fd.Deserialize(Reader)
                                        End If
                                    End If
                            End Select
                        Loop While Reader.NodeType <> XmlNodeType.EndElement OrElse Reader.Name <> "MainEntity"
                    Case "Scripts"
                        ' The script manager reads its own subtree from the shared reader.
                        Me.ScriptManager.Deserialize(Reader)
                End Select
            End If
        Loop While Reader.NodeType <> XmlNodeType.None OrElse Reader.LocalName <> ""
    End Sub

    ''' <summary>
    ''' Returns the live list, so callers that add or remove items change what is saved and looked
    ''' up.
    ''' </summary>
    Public ReadOnly Property Relationships() As List(Of Relationship)
        Get
            Return _Relationships
        End Get
    End Property
    ''' <summary>
    ''' Matches either the stored name or its "clean" form and returns the first match in list
    ''' order; Nothing when none matches. MoveRelationshipToEnd therefore affects which of two
    ''' same-named entries is found.
    ''' </summary>
    Public Function GetRelationship(ByVal Name As String) As Relationship
        For Each r As Relationship In Me.Relationships
            If r.RelationshipName = Name OrElse r.RelationshipNameClean = Name Then
                Return r
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Steps: resolve the tables, ensure the foreign key field exists, ensure the display field
    ''' exists, pick a screen, then build and register the relationship. Any failure is logged and
    ''' returns Nothing. Fields created in earlier steps are saved immediately, so they remain even
    ''' when a later step gives up.
    ''' </summary>
    Public Function CreateNewRelationship(ByVal RelationshipName As String, ByVal ParentTableType As EntityTypes, ByVal ParentTableName As String, ByVal ChildTableName As String, ByVal ForeignKey As String, ByVal DisplayNameField As String, ByVal ScreenName As String) As Relationship
        Dim ChildTable As CustomTable = Me.CTM.CustomTable(ChildTableName)
        Dim ParentTable As ACTEntity
        ' A custom parent is found by name through CTM; any other parent comes from ATM by type,
        ' and ParentTableName is then used only for the Contact/Company/Group test and the
        ' constructor.
        If ParentTableType = EntityTypes.CustomEntity Then
            ParentTable = Me.CTM.CustomTable(ParentTableName)
        Else
            ParentTable = Me.ATM(ParentTableType)
        End If

        'Create a relationship between custom tables.
        Dim FKField As Field = Nothing

        Try
            ' A blank value or the literal "NOT USED" means the relationship has no foreign key
            ' field.
            If Trim(ForeignKey) <> "" AndAlso ForeignKey <> "NOT USED" Then
                FKField = ChildTable.GetField(ForeignKey)
                If FKField Is Nothing Then
                    ' A missing key field is created on the child table as Character with a
                    ' maximum length of 36. It is saved through the framework and then added to
                    ' the table's field list, which supplies the Field object.
                    Dim LookupField As Act.Framework.Database.FieldDescriptor = Me.CTM.CustomTable(ChildTableName).AddField(ForeignKey, ForeignKey, ForeignKey, Act.Framework.Database.FieldDataType.Character, False)
                    Me.CTM.SetMaxLength(LookupField, 36, False)
                    Me.ActFwk.Fields.Save(LookupField)
                    FKField = Me.CTM.CustomTable(ChildTableName).AddFieldToList(LookupField)
                End If
            End If
        Catch ex As Exception
            Log.WriteToLog("There was an error creating the foreign key field.  Relationship not created.", ex, Log.DiagnosticLevel.ErrorLog)
            Return Nothing
        End Try

        'Create a new display field on the ParentTable table.
        Dim DisplayNameFD As Field = Nothing
        Try
            ' A display field is required. A blank name stops creation before any display field
            ' work, though a key field created above stays.
            If Trim(DisplayNameField) <> "" Then
                DisplayNameFD = ParentTable.FieldDescriptor(DisplayNameField)
                If DisplayNameFD Is Nothing Then    'Create a new field
                    ' New display fields are created only on custom parents; a main-entity parent
                    ' must already have the field.
                    If ParentTableType = EntityTypes.CustomEntity Then
                        Dim LookupField As Act.Framework.Database.FieldDescriptor = Me.CTM.CustomTable(ParentTableName).AddField(DisplayNameField, DisplayNameField, DisplayNameField, Act.Framework.Database.FieldDataType.Character, False)
                        ' Display fields get a maximum length of 200, wider than the 36 used for
                        ' key fields.
                        Me.CTM.SetMaxLength(LookupField, 200, False)
                        Me.ActFwk.Fields.Save(LookupField)
                        DisplayNameFD = Me.CTM.CustomTable(ParentTableName).AddFieldToList(LookupField)
                    Else
                        'You can't create a new field on a main entity.
                        Log.WriteToLog("Cannot create a new field for a non-custom entity.  Relationship not created.", Log.DiagnosticLevel.ErrorLog)
                        Return Nothing
                    End If
                End If
            Else
                Log.WriteToLog("Display Name cannot be blank.  Relationship not created.", Log.DiagnosticLevel.ErrorLog)
                Return Nothing
            End If
        Catch ex As Exception
            Log.WriteToLog("There was an error creating the display field.  Relationship not created.", ex, Log.DiagnosticLevel.ErrorLog)
            Return Nothing
        End Try

        ' Creation goes ahead in two cases: a Contact, Company or Group parent with no key field,
        ' or any parent whose key field has a descriptor. For example, an Opportunity parent with
        ' a blank key gets FKField Nothing, so this test fails and Nothing is returned without a
        ' log entry.
        If ((ParentTableName = "Contact" OrElse ParentTableName = "Company" OrElse ParentTableName = "Group") AndAlso FKField Is Nothing) OrElse (Not FKField Is Nothing AndAlso Not FKField.FieldDescriptor Is Nothing) Then
            Try
                ' A blank screen name selects the child table's first screen, or creates one named
                ' after the table when it has none.
                If ScreenName = "" Then
                    If ChildTable.Screens.Count = 0 Then
                        'Create default screen for table
                        Dim s As Layout.Screen = Me.LayoutManager.AddScreen(ChildTable.DisplayName)
                        s.Table = ChildTable
                        ScreenName = s.Name
                    Else
                        ScreenName = ChildTable.Screens(0).Name
                    End If
                End If

                Dim R As Relationship
                ' The constructor chosen depends on whether a key field exists; the one without a
                ' key has no ChildTableField to link.
                If Not FKField Is Nothing Then
                    R = New Relationship(Me, RelationshipName, ParentTableName, ChildTableName, FKField, DisplayNameFD, ScreenName)
                Else
                    R = New Relationship(Me, RelationshipName, ParentTableName, ChildTableName, DisplayNameFD, ScreenName)
                End If
                If Not R Is Nothing Then
                    Me.AddRelationship(R)
                End If
                Return R
            Catch ex As Exception
                Log.WriteToLog("There was an error creating the relationship.", ex, Log.DiagnosticLevel.ErrorLog)
            End Try
        End If
        ' Reached when the test above fails or an exception was logged during creation.
        Return Nothing
    End Function
    Public Sub AddRelationship(ByVal r As Relationship)
        Me.Relationships.Add(r)
    End Sub
    ''' <summary>
    ''' Clears the relationship link on both fields before removing it from the list, so neither
    ''' field keeps pointing at the deleted relationship.
    ''' </summary>
    Public Sub DeleteRelationship(ByVal r As Relationship)
        If Not r.ParentTableDisplayField Is Nothing Then
            r.ParentTableDisplayField.Relationship = Nothing
        End If
        If Not r.ChildTableField Is Nothing Then
            r.ChildTableField.Relationship = Nothing
        End If
        Me.Relationships.Remove(r)
    End Sub
    Public Sub ModifyRelationship(ByVal Relationship As Relationship, ByVal Name As String, ByVal DisplayFieldName As String, ByVal ScreenName As String)
        Relationship.RelationshipName = Name
        ' Whatever GetField returns for the name, including Nothing, is passed to
        ' SetParentTableDisplayField.
        Relationship.SetParentTableDisplayField(Relationship.ParentTable.GetField(DisplayFieldName))
        ' A blank screen name leaves the current screen unchanged.
        If ScreenName <> "" Then
            Relationship.ScreenName = ScreenName
        End If
    End Sub
    ''' <summary>
    ''' Changes the order used for saving, grid data and name lookup.
    ''' </summary>
    Public Sub MoveRelationshipToEnd(ByVal Relationship As Relationship)
        Me.Relationships.Remove(Relationship)
        Me.Relationships.Add(Relationship)
    End Sub

    ''' <summary>
    ''' Stores the current personal settings as the default, then saves the whole metadata file so
    ''' the default travels with it.
    ''' </summary>
    Public Sub SavePersonalSettingsAsDefault()
        Globals.DefaultPersonalSettings = SavePersonalSettingsToString()
        Me.Save(Globals.MetadataFile, "SaveDefaultPersonalSettings")
    End Sub

    Public Sub SavePersonalSettingsToFile()
        SavePersonalSettingsToFile(Globals.PersonalFile)
    End Sub
    ''' <summary>
    ''' Does nothing while Globals.DoNotSavePersonalSettings is set; otherwise the file is
    ''' overwritten with the full settings XML.
    ''' </summary>
    Public Sub SavePersonalSettingsToFile(ByVal Filename As String)
        If Not Globals.DoNotSavePersonalSettings Then
            Dim PersonalStrings As String = Me.SavePersonalSettingsToString
            Dim sw As New StreamWriter(Filename)
            sw.Write(PersonalStrings)
            sw.Close()
        End If
    End Sub
    ''' <summary>
    ''' Layout: a PersonalSettings root holding ShowWelcomeScreen, then a GridData element that
    ''' holds one Relationship element per relationship followed by Table elements for custom
    ''' tables.
    ''' </summary>
    Public Function SavePersonalSettingsToString() As String
        'This function saves out all of the personal settings.
        Dim sb As New System.Text.StringBuilder
        Dim sw As New StringWriter(sb)
        Dim XMLFile As New XmlTextWriter(sw)
        XMLFile.WriteStartDocument()
        XMLFile.WriteStartElement("PersonalSettings")

        XMLFile.WriteAttributeString("ShowWelcomeScreen", Globals.ShowWelcomeScreen)
        XMLFile.WriteStartElement("GridData")
        For Each r As Relationship In Me.Relationships
            XMLFile.WriteStartElement("Relationship")
            XMLFile.WriteAttributeString("Name", r.RelationshipName)
            ' WriteRaw inserts the filter text without escaping. The loader keeps it only when it
            ' is a GridFilter element, which it reads back whole with ReadOuterXml.
            If r.GridFilter <> "" Then
                XMLFile.WriteRaw(r.GridFilter)
            End If
            ' The four column and group loops share one shape and differ only in element name.
            ' RelatedFieldRelationship is written only for related-entity fields, and the loader
            ' uses it only for ChildColumn.
            For Each gc As GridColumn In r.ChildGridColumns
                XMLFile.WriteStartElement("ChildColumn")
                If Not gc.Field Is Nothing Then
                    If gc.Field.IsRelatedEntityField Then
                        XMLFile.WriteAttributeString("RelatedFieldRelationship", DirectCast(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
                    End If
                    XMLFile.WriteAttributeString("Field", gc.Field.FieldAlias)
                End If
                ' A column without a field still writes Width, SortType and SummaryType, but the
                ' loader skips entries with no Field attribute.
                XMLFile.WriteAttributeString("Width", gc.Width)
                ' The sort type is stored as its integer value; the loader treats a blank value as
                ' "0".
                XMLFile.WriteAttributeString("SortType", CInt(gc.SortType))
                XMLFile.WriteAttributeString("SummaryType", gc.SummaryType)
                XMLFile.WriteEndElement()
            Next
            For Each gc As GridColumn In r.ParentGridColumns
                XMLFile.WriteStartElement("ParentColumn")
                If Not gc.Field Is Nothing Then
                    If gc.Field.IsRelatedEntityField Then
                        XMLFile.WriteAttributeString("RelatedFieldRelationship", DirectCast(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
                    End If
                    XMLFile.WriteAttributeString("Field", gc.Field.FieldAlias)
                End If
                XMLFile.WriteAttributeString("Width", gc.Width)
                XMLFile.WriteAttributeString("SortType", CInt(gc.SortType))
                XMLFile.WriteAttributeString("SummaryType", gc.SummaryType)
                XMLFile.WriteEndElement()
            Next

            For Each gc As GridColumn In r.ChildGridGroups
                XMLFile.WriteStartElement("ChildGroup")
                If Not gc.Field Is Nothing Then
                    If gc.Field.IsRelatedEntityField Then
                        XMLFile.WriteAttributeString("RelatedFieldRelationship", DirectCast(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
                    End If
                    XMLFile.WriteAttributeString("Field", gc.Field.FieldAlias)
                End If
                XMLFile.WriteAttributeString("Width", gc.Width)
                XMLFile.WriteAttributeString("SortType", CInt(gc.SortType))
                XMLFile.WriteAttributeString("SummaryType", gc.SummaryType)
                XMLFile.WriteEndElement()
            Next
            For Each gc As GridColumn In r.ParentGridGroups
                XMLFile.WriteStartElement("ParentGroup")
                If Not gc.Field Is Nothing Then
                    If gc.Field.IsRelatedEntityField Then
                        XMLFile.WriteAttributeString("RelatedFieldRelationship", DirectCast(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
                    End If
                    XMLFile.WriteAttributeString("Field", gc.Field.FieldAlias)
                End If
                XMLFile.WriteAttributeString("Width", gc.Width)
                XMLFile.WriteAttributeString("SortType", CInt(gc.SortType))
                XMLFile.WriteAttributeString("SummaryType", gc.SummaryType)
                XMLFile.WriteEndElement()
            Next
            ' Closes the Relationship element started at the top of this loop.
            XMLFile.WriteEndElement()
        Next


        For Each t As CustomTable In Me.CTM.CustomTables
            ' A table with no grid columns is left out entirely, including its groups and filter.
            If Not t.GridColumns Is Nothing AndAlso t.GridColumns.Count > 0 Then
                XMLFile.WriteStartElement("Table")
                XMLFile.WriteAttributeString("Name", t.Name)
                If t.GridFilter <> "" Then
                    XMLFile.WriteRaw(t.GridFilter)
                End If
                For Each gc As GridColumn In t.GridColumns
                    XMLFile.WriteStartElement("GridColumn")
                    If Not gc.Field Is Nothing Then
                        XMLFile.WriteAttributeString("Field", gc.Field.FieldAlias)
                    End If
                    XMLFile.WriteAttributeString("Width", gc.Width)
                    XMLFile.WriteAttributeString("SortType", CInt(gc.SortType))
                    XMLFile.WriteAttributeString("SummaryType", gc.SummaryType)
                    XMLFile.WriteEndElement()
                Next
                For Each gc As GridColumn In t.GridGroups
                    XMLFile.WriteStartElement("GridGroup")
                    If Not gc.Field Is Nothing Then
                        XMLFile.WriteAttributeString("Field", gc.Field.FieldAlias)
                    End If
                    XMLFile.WriteAttributeString("Width", gc.Width)
                    XMLFile.WriteAttributeString("SortType", CInt(gc.SortType))
                    XMLFile.WriteAttributeString("SummaryType", gc.SummaryType)
                    XMLFile.WriteEndElement()
                Next
                XMLFile.WriteEndElement()
            End If
        Next


        ' This closes GridData, which is still open, so the Table elements sit inside GridData
        ' where the loader looks for them.
        XMLFile.WriteEndElement()
        ' Closes PersonalSettings.
        XMLFile.WriteEndElement()
        XMLFile.Flush()
        XMLFile.Close()
        Return sb.ToString
    End Function

    ''' <summary>
    ''' With no personal file, the defaults stored in the metadata are used.
    ''' </summary>
    Public Sub LoadPersonalSettingsFromFile()
        Dim strPersonalSettings As String = ""
        If System.IO.File.Exists(Globals.PersonalFile) Then
            Dim SR As New StreamReader(Globals.PersonalFile)
            strPersonalSettings = SR.ReadToEnd
            SR.Close()
        Else
            strPersonalSettings = Globals.DefaultPersonalSettings
        End If
        Me.LoadPersonalSettingsFromString(strPersonalSettings)
    End Sub
    ''' <summary>
    ''' A Nothing or empty string leaves all settings as they are.
    ''' </summary>
    Public Sub LoadPersonalSettingsFromString(ByVal XMLString As String)
        If Not XMLString Is Nothing AndAlso XMLString.Length > 0 Then
            Dim settings As New XmlReaderSettings()
            Dim Reader As XmlReader = XmlReader.Create(New StringReader(XMLString), settings)
            Dim NodeName As String
            Do
                Reader.Read()
                If Reader.NodeType = XmlNodeType.Element Then
                    NodeName = Reader.LocalName
                    Select Case NodeName
                        Case "PersonalSettings"
                            ' TryParse writes its result into Globals.ShowWelcomeScreen; a missing
                            ' or invalid value sets it False, and the line below turns that into
                            ' True.
                            If Boolean.TryParse(Reader.Item("ShowWelcomeScreen"), Globals.ShowWelcomeScreen) = False Then
                                Globals.ShowWelcomeScreen = True
                            End If
                        Case "GridData"
                            ' Walks the children of GridData until its closing tag, or the closing
                            ' PersonalSettings tag when GridData is empty.
                            Do
                                Reader.Read()
                                If Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "Relationship" Then
                                    Dim sRelationship As String = Reader.Item("Name")
                                    ' A name with no matching relationship skips the element. Its
                                    ' child elements are then passed over by the GridData loop,
                                    ' since they are neither Relationship nor Table.
                                    Dim r As Relationship = GetRelationship(sRelationship)
                                    If Not r Is Nothing Then
                                        ' An empty Relationship element has no end tag, so the
                                        ' inner loop would run on into the following elements; it
                                        ' is skipped.
                                        If Not Reader.IsEmptyElement Then
                                            Dim bTryAgain As Boolean = False
                                            Do
                                                ' ReadOuterXml has already moved the reader to the
                                                ' node after GridFilter. That node must be examined
                                                ' without another Read, or it would be passed over.
                                                If Not bTryAgain Then
                                                    Reader.Read()
                                                End If
                                                bTryAgain = False
                                                If Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "ChildColumn" Then
                                                    Dim gc As GridColumn = Nothing
                                                    ' A missing Field attribute reads as Nothing, which
                                                    ' VB compares equal to "", so both missing and empty
                                                    ' fields skip the column.
                                                    If Reader.Item("Field") <> "" Then
                                                        Dim sSortType As String = Reader.Item("SortType")
                                                        If sSortType = "" Then
                                                            sSortType = "0"
                                                        End If
                                                        Dim sRelatedFieldRelationship As String = Reader.Item("RelatedFieldRelationship")
                                                        ' A related-entity column is resolved through the
                                                        ' named relationship before its field is looked up
                                                        ' on the child table.
                                                        If String.IsNullOrEmpty(sRelatedFieldRelationship) Then
                                                            gc = New GridColumn(r.ChildTable.GetField(Reader.Item("Field")), Reader.Item("Width"), sSortType, Reader.Item("SummaryType"))
                                                        Else
                                                            Dim rlshp As Relationship = GetRelationship(sRelatedFieldRelationship)
                                                            gc = New GridColumn(r.ChildTable.GetField(Reader.Item("Field"), rlshp), Reader.Item("Width"), sSortType, Reader.Item("SummaryType"))
                                                        End If
                                                    End If
                                                    If Not gc Is Nothing Then
                                                        ' Columns are added through the relationship's
                                                        ' methods, while groups below are added directly to
                                                        ' its lists; neither clears existing entries first.
                                                        r.AddChildGridColumn(gc)
                                                    End If
                                                ElseIf Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "ParentColumn" Then
                                                    Dim gc As GridColumn = Nothing
                                                    If Reader.Item("Field") <> "" Then
                                                        Dim sSortType As String = Reader.Item("SortType")
                                                        If sSortType = "" Then
                                                            sSortType = "0"
                                                        End If
                                                        gc = New GridColumn(r.ParentTable.GetField(Reader.Item("Field")), Reader.Item("Width"), sSortType, Reader.Item("SummaryType"))
                                                    End If
                                                    If Not gc Is Nothing Then
                                                        r.AddParentGridColumn(gc)
                                                    End If
                                                ElseIf Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "ParentGroup" Then
                                                    Dim gc As GridColumn = Nothing
                                                    If Reader.Item("Field") <> "" Then
                                                        Dim sSortType As String = Reader.Item("SortType")
                                                        If sSortType = "" Then
                                                            sSortType = "0"
                                                        End If
                                                        gc = New GridColumn(r.ParentTable.GetField(Reader.Item("Field")), Reader.Item("Width"), sSortType, Reader.Item("SummaryType"))
                                                    End If
                                                    If Not gc Is Nothing Then
                                                        r.ParentGridGroups.Add(gc)
                                                    End If
                                                ElseIf Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "ChildGroup" Then
                                                    Dim gc As GridColumn = Nothing
                                                    If Reader.Item("Field") <> "" Then
                                                        Dim sSortType As String = Reader.Item("SortType")
                                                        If sSortType = "" Then
                                                            sSortType = "0"
                                                        End If
                                                        gc = New GridColumn(r.ChildTable.GetField(Reader.Item("Field")), Reader.Item("Width"), sSortType, Reader.Item("SummaryType"))
                                                    End If
                                                    If Not gc Is Nothing Then
                                                        r.ChildGridGroups.Add(gc)
                                                    End If
                                                ElseIf Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "GridFilter" Then
                                                    ' Stores the whole GridFilter element as text, in
                                                    ' the form SavePersonalSettingsToString writes back
                                                    ' with WriteRaw.
                                                    r.GridFilter = Reader.ReadOuterXml()
                                                    bTryAgain = True
                                                End If
                                            Loop Until Reader.NodeType = XmlNodeType.EndElement AndAlso Reader.LocalName = "Relationship"
                                        End If
                                    End If
                                ElseIf Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "Table" Then
                                    Dim sTable As String = Reader.Item("Name")
                                    ' Unknown table names are skipped the same way as unknown
                                    ' relationships.
                                    Dim t As CustomTable = Me.CTM.CustomTable(sTable)
                                    If Not t Is Nothing Then
                                        If Not Reader.IsEmptyElement Then
                                            Dim bTryAgain As Boolean = False
                                            Do
                                                If Not bTryAgain Then
                                                    Reader.Read()
                                                End If
                                                bTryAgain = False
                                                If Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "GridColumn" Then
                                                    Dim gc As GridColumn = Nothing
                                                    If Reader.Item("Field") <> "" Then
                                                        Dim sSortType As String = Reader.Item("SortType")
                                                        If sSortType = "" Then
                                                            sSortType = "0"
                                                        End If
                                                        gc = New GridColumn(t.GetField(Reader.Item("Field")), Reader.Item("Width"), sSortType, Reader.Item("SummaryType"))
                                                    End If
                                                    If Not gc Is Nothing Then
                                                        ' Appended to the table's existing lists; nothing is
                                                        ' cleared before loading.
                                                        t.GridColumns.Add(gc)
                                                    End If
                                                ElseIf Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "GridGroup" Then
                                                    Dim gc As GridColumn = Nothing
                                                    If Reader.Item("Field") <> "" Then
                                                        Dim sSortType As String = Reader.Item("SortType")
                                                        If sSortType = "" Then
                                                            sSortType = "0"
                                                        End If
                                                        gc = New GridColumn(t.GetField(Reader.Item("Field")), Reader.Item("Width"), sSortType, Reader.Item("SummaryType"))
                                                    End If
                                                    If Not gc Is Nothing Then
                                                        t.GridGroups.Add(gc)
                                                    End If
                                                ElseIf Reader.NodeType = XmlNodeType.Element AndAlso Reader.LocalName = "GridFilter" Then
                                                    t.GridFilter = Reader.ReadOuterXml()
                                                    bTryAgain = True
                                                End If
                                            Loop Until Reader.NodeType = XmlNodeType.EndElement AndAlso Reader.LocalName = "Table"
                                        End If
                                    End If
                                End If
                            Loop Until (Reader.NodeType = XmlNodeType.EndElement AndAlso Reader.LocalName = "GridData") OrElse (Reader.NodeType = XmlNodeType.EndElement AndAlso Reader.LocalName = "PersonalSettings")
                    End Select
                End If
            Loop Until Reader.NodeType = XmlNodeType.None AndAlso Reader.LocalName = ""
        End If
    End Sub

#Region " Activation "
    ''' <summary>
    ''' Loads the activation assembly from the program files folder by reflection, creates its
    ''' activation type, sets its file name property and registers two code/edition pairs through
    ''' AddCode. Any failure is logged and Nothing is returned.
    ''' </summary>
    Private Function CreateActivationObject() As Object
        Try
            Dim T As Type = System.Reflection.Assembly.LoadFrom(Globals.ProgramFilesFolder & "\WelvoVia.Activation.dll").GetType("WelvoVia.Activation.PrimaryActivation")
            Dim ActivationFilename As System.Reflection.PropertyInfo = T.GetProperty("ActivationFilename")
            Dim AddCode As System.Reflection.MethodInfo = T.GetMethod("AddCode")
            Dim ActInstance As Object = Activator.CreateInstance(T, "WelvoVia Designer")
            ActivationFilename.SetValue(ActInstance, "TLDNAReg", Nothing)
            AddCode.Invoke(ActInstance, New Object() {CType("k", Char), "Standard"})
            AddCode.Invoke(ActInstance, New Object() {CType("m", Char), "Express"})
            Return ActInstance
        Catch ex As Exception
            Log.WriteToLog("Unable to load activation DLL.", Log.DiagnosticLevel.ErrorLog)
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the activation assembly's contact object by reflection, filled from the current
    ''' user's contact record. It has no Catch, so load or lookup failures go to the caller.
    ''' </summary>
    Private Function CreateActivationContactInfo() As Object
        Dim T As Type = System.Reflection.Assembly.LoadFrom(Globals.ProgramFilesFolder & "\WelvoVia.Activation.dll").GetType("WelvoVia.Activation.ContactInfo")
        Dim Company As System.Reflection.FieldInfo = T.GetField("Company")
        Dim Name As System.Reflection.FieldInfo = T.GetField("Name")
        Dim Address1 As System.Reflection.FieldInfo = T.GetField("Address1")
        Dim Address2 As System.Reflection.FieldInfo = T.GetField("Address2")
        Dim City As System.Reflection.FieldInfo = T.GetField("City")
        Dim State As System.Reflection.FieldInfo = T.GetField("State")
        Dim Zip As System.Reflection.FieldInfo = T.GetField("Zip")
        Dim Phone As System.Reflection.FieldInfo = T.GetField("Phone")
        Dim Email As System.Reflection.FieldInfo = T.GetField("Email")

        Dim c As Act.Framework.Contacts.Contact = Me.ActFwk.CurrentUser.Contact
        Dim ContactInfo As Object = Activator.CreateInstance(T, New Object() {})
        Company.SetValue(ContactInfo, c.ContactFields("Company", CType(2, FieldNameType)))
        Name.SetValue(ContactInfo, c.FullName)
        Address1.SetValue(ContactInfo, c.ContactFields("TBL_CONTACT.BUSINESS_LINE1", CType(0, FieldNameType)))
        Address2.SetValue(ContactInfo, c.ContactFields("TBL_CONTACT.BUSINESS_LINE2", CType(0, FieldNameType)))
        City.SetValue(ContactInfo, c.ContactFields("TBL_CONTACT.BUSINESS_CITY", CType(0, FieldNameType)))
        State.SetValue(ContactInfo, c.ContactFields("TBL_CONTACT.BUSINESS_STATE", CType(0, FieldNameType)))
        Zip.SetValue(ContactInfo, c.ContactFields("TBL_CONTACT.BUSINESS_POSTALCODE", CType(0, FieldNameType)))
        Phone.SetValue(ContactInfo, c.ContactFields("TBL_CONTACT.BUSINESS_PHONE", CType(0, FieldNameType)))
        Email.SetValue(ContactInfo, c.ContactFields("TBL_CONTACT.BUSINESS_EMAIL", CType(0, FieldNameType)))
        Return ContactInfo
    End Function
    ''' <summary>
    ''' Without a UI, fixed values are set and True is returned. With a UI, a bypass check runs
    ''' first and VerifyActivation runs only if that check returns "None"; "None" after both means
    ''' not activated.
    ''' </summary>
    Public Function Activate() As Boolean
        If Not Me.ActUI Is Nothing Then
            Dim Edition As String = "None"
            Dim Act As Object = CreateActivationObject()
            If Not Act Is Nothing Then
                ' Act is typed as Object, so these calls are resolved at run time by late binding.
                Edition = Act.CheckActivationBypass("Standard")
                If Edition = "None" Then
                    Edition = Act.VerifyActivation(True, True, "Standard", "tldna.dat", CreateActivationContactInfo)
                End If
                If Edition = "None" Then
                    Return False
                Else
                    ' Only a successful activation sets the serial number and edition; a False
                    ' result leaves the earlier values.
                    _SerialNumber = Act.GetSerialNumber
                    _Edition = Edition
                    Return True
                End If
            End If
        Else
            ' A non-interactive run always gets the Standard edition without calling the
            ' activation assembly.
            _SerialNumber = "NonUI"
            _Edition = "Standard"
            Return True
        End If
        ' Reached when the activation object could not be created.
        Return False
    End Function
    ''' <summary>
    ''' Friend setters let code in the same assembly set the serial number and edition without going
    ''' through Activate.
    ''' </summary>
    Friend Sub SetSerialNumber(ByVal SN As String)
        _SerialNumber = SN
    End Sub
    Friend Sub SetEdition(ByVal Edition As String)
        _Edition = Edition
    End Sub
    ''' <summary>
    ''' Compares the current user's role name with "Browse" exactly.
    ''' </summary>
    Public ReadOnly Property IsBrowseUser() As Boolean
        Get
            Return Me.ActFwk.CurrentUser.Role.Name = "Browse"
        End Get
    End Property
    Public ReadOnly Property UserCanDelete() As Boolean
        Get
            ' Only this property checks for a missing framework; the role checks around it would
            ' throw instead.
            If Not Me.ActFwk Is Nothing Then
                Return Me.ActFwk.CurrentUser.AllowDelete
            End If
            Return False
        End Get
    End Property
    Public ReadOnly Property IsUserAdministrator() As Boolean
        Get
            ' Compares the text form of the role ID with a fixed identifier, so any other role
            ' returns False.
            If Me.ActFwk.CurrentUser.Role.RoleID.ToString = "dcd9ff3a-117b-4585-932d-03cd56ef10de" Then Return True
            Return False
        End Get
    End Property
    Public ReadOnly Property IsUserManager() As Boolean
        Get
            If Me.ActFwk.CurrentUser.Role.RoleID.ToString = "bb4bfa48-a9dd-423b-8e8c-21675e7f5d53" Then Return True
            Return False
        End Get
    End Property
    Public ReadOnly Property IsRemoteDatabase() As Boolean
        Get
            ' True when the open database is a synchronization subscriber.
            Return Me.ActFwk.SynchronizationManager.IsSubscriberDB
        End Get
    End Property

    ''' <summary>
    ''' While Edition is Nothing, neither comparison matches and False is returned.
    ''' </summary>
    Public Function IsFullEdition() As Boolean
        ' Both "Standard" and "WelvoVia Results" count as the full edition.
        If Me.Edition = "Standard" OrElse Me.Edition = "WelvoVia Results" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsExpressEdition() As Boolean
        If Me.Edition = "Express" Then
            Return True
        End If
        Return False
    End Function
    Public Function IsLiteEdition() As Boolean
        If Me.Edition = "Lite" Then
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Checks only the feature set of the current edition; a feature is present when all of its
    ''' bits are in that set. For example, with Feature = 6 and a set of 4, 4 And 6 = 4, which is
    ''' not 6, so the result is False. An unknown or unset edition always returns False.
    ''' </summary>
    Public Function ContainsFeature(ByVal Feature As Globals.Features) As Boolean
        If IsFullEdition() Then
            If (Globals.FullFeatureSet And Feature) = Feature Then
                Return True
            End If
        ElseIf IsExpressEdition() Then
            If (Globals.ExpressFeatureSet And Feature) = Feature Then
                Return True
            End If
        ElseIf IsLiteEdition() Then
            If (Globals.LiteFeatureSet And Feature) = Feature Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Same all-bits test against Globals.UserPermissions: a combined permission is granted only
    ''' when every one of its bits is set.
    ''' </summary>
    Public Function CanIUserPermission(ByVal Permission As Globals.UserPermissionsList) As Boolean
        If (Globals.UserPermissions And Permission) = Permission Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

    ''' <summary>
    ''' CustomEntity tells CreateNewRelationship to find the parent by name through CTM; the other
    ''' members select a main entity through ATM.
    ''' </summary>
    Public Enum EntityTypes As Integer
        Activity = 0
        Company = 1
        Contact = 2
        CustomEntity = 3
        Group = 4
        History = 5
        Note = 6
        Opportunity = 7
    End Enum

    ''' <summary>
    ''' Values are explicit and listed out of numeric order: 0 to 17, plus a separate range from 100
    ''' to 105.
    ''' </summary>
    Public Enum FieldDataTypes As Integer
        AnnualEvent = 13
        Calculated = 15
        Character = 1
        Currency = 8
        [Date] = 10
        DateTime = 12
        [Decimal] = 9
        Email = 16
        InitalCaps = 2
        Lowercase = 3
        Memo = 5
        Number = 7
        Phone = 17
        Picture = 14
        Time = 11
        Uppercase = 4
        Url = 6
        YesNo = 0
        Activity = 100
        Opportunity = 101
        Lookup = 102
        Contact = 103
        Company = 104
        Group = 105
    End Enum

End Class
