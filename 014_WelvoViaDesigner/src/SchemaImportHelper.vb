' Imports a schema file in two stages. GetMetaData parses the XML into the MetaTables, MetaLayouts
' and MetaTemplates lists and changes nothing outside this object. A caller then passes the chosen
' subsets to CreateSchema, which creates missing tables and fields through the manager, records
' old-to-new field names in FieldTranslations, and then writes layout and template files that
' depend on those names. CreateDesignerMetadata reads the same kind of file twice: the first pass
' adds empty screens, and the second populates them and adds relationships and calculations.
' Progress and per-item errors go through ImportTablesWriteToLog, so one bad element is logged and
' the import carries on.
Imports System.Xml
Imports System.IO
Imports WelvoVia.Designer.Layout

Public Class SchemaImportHelper

    ''' <summary>
    ''' Maps each field's SQLFieldName from the file to the name it has after import:
    ''' "TableName.ColumnName" for a newly created field, or the existing field's Name. Only the
    ''' first mapping for a key is kept, and the table is never cleared, so entries from earlier
    ''' CreateSchema calls on this instance stay in use. CreateLayout reads it to rewrite field
    ''' references.
    ''' </summary>
    Private FieldTranslations As New Hashtable

#Region " Variable Declarations "
    Public _MetadataManager As MetaDataManager

    ''' <summary>
    ''' Filled by GetMetaData, which clears all three lists first. CreateSchema only acts on entries
    ''' whose instances also appear in its argument lists.
    ''' </summary>
    Public MetaTables As New List(Of MetaTable)
    Public MetaTemplates As New List(Of MetaTemplate)
    Public MetaLayouts As New List(Of MetaLayout)
    ''' <summary>
    ''' Taken HTML-decoded from the MetadataManager element's attribute, and copied to Globals by
    ''' CreateSchema.
    ''' </summary>
    Private DefaultPersonalSettings As String
    ''' <summary>
    ''' Holds every logged message with its indent tabs but without the timestamp that the list box
    ''' entries get.
    ''' </summary>
    Public ImportLog As String
    ''' <summary>
    ''' Must be assigned before any method that logs runs, because ImportTablesWriteToLog writes to
    ''' it without a null check.
    ''' </summary>
    Public lstLogs As ListBox
    ''' <summary>
    ''' Current log indent level. ImportTablesWriteToLog prefixes each message with this many tabs
    ''' and then adjusts the level by its ModifyIndent argument.
    ''' </summary>
    Private u As Integer
#End Region

    Public Sub New(ByVal MetadataManager As MetaDataManager)

        Me._MetadataManager = MetadataManager

    End Sub

#Region " Accessor Methods "
    Private ReadOnly Property Manager() As MetaDataManager
        Get
            Return Me._MetadataManager
        End Get
    End Property
#End Region


    ''' <summary>
    ''' Reads the whole file into memory and walks it with a forward-only reader. Table and
    ''' MainEntity elements each start an inner loop that collects their Field children until the
    ''' matching end tag. Layout and Template elements keep their Base64 payloads undecoded. An
    ''' exception outside the per-element handlers ends the parse and is shown in a message box,
    ''' leaving the lists partly filled.
    ''' </summary>
    Public Sub GetMetaData(ByVal File As String)

        MetaTables.Clear()
        MetaLayouts.Clear()
        MetaTemplates.Clear()

        Dim XMLString As String
        Dim xmlSetting As New XmlReaderSettings
        xmlSetting.IgnoreWhitespace = True
        Dim reader As XmlReader

        Dim sr As StreamReader
        Try
            sr = New StreamReader(File)
            XMLString = sr.ReadToEnd
            sr.Close()

            ' The reader is built over the in-memory string, so the file is already closed during
            ' parsing. Ignoring whitespace keeps the NodeType checks from landing on text nodes
            ' between elements.
            reader = XmlReader.Create(New StringReader(XMLString), xmlSetting)

            Dim l As String
            Dim currentTable As MetaTable
            Dim currentLayout As MetaLayout
            Dim currentTemplate As MetaTemplate
            Dim isCustom As Boolean

            ' Read is called before each check, and after the last node it leaves NodeType as None
            ' with an empty LocalName. That is the exit condition at the bottom of the loop.
            Do
                reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.LocalName
                        Case "MetadataManager"

                            DefaultPersonalSettings = System.Web.HttpUtility.HtmlDecode(reader.Item("DefaultPersonalSettings"))

                        ' For a plain Table, fields are collected only when IsCustom parses as
                        ' True. Any other field is skipped, and isCustom is reset by TryParse for
                        ' every field.
                        Case "Table"
                            Try
                                ' CreateMetaTable may move the reader past a Picture child. The
                                ' readNext flag avoids reading a second time and skipping the node
                                ' it stopped on.
                                currentTable = CreateMetaTable(reader)
                                MetaTables.Add(currentTable)
                                ' CreateMetaTable leaves the reader on the first node it did not
                                ' use, unless it stayed on the start tag.
                                Dim readNext As Boolean = reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "Table"
                                Do
                                    If readNext Then reader.Read()
                                    readNext = True
                                    If reader.NodeType = XmlNodeType.Element Then
                                        l = reader.LocalName
                                        If l = "Field" Then
                                            Try

                                                Boolean.TryParse(reader.Item("IsCustom"), isCustom)
                                                If isCustom Then
                                                    Dim f As MetaField = CreateMetaField(reader, MetaDataManager.EntityTypes.CustomEntity, currentTable)
                                                End If


                                            Catch ex As Exception
                                                ImportTablesWriteToLog("There was an unexpected error creating a field.  " & ex.ToString)
                                            End Try
                                        End If
                                    End If
                                Loop While Not reader.NodeType = XmlNodeType.EndElement OrElse Not reader.LocalName = "Table"

                            Catch ex As Exception
                                ImportTablesWriteToLog("There was an unexpected error creating the table.  " & ex.ToString)
                            End Try

                        Case "MainEntity"
                            Try
                                ' The EntityType attribute must name a member of EntityTypes. A
                                ' missing or unknown name throws here and the whole entity is
                                ' logged as failed. Unlike a plain Table, every Field under a
                                ' MainEntity is collected with this type.
                                Dim EntityType As MetaDataManager.EntityTypes = CType([Enum].Parse(GetType(MetaDataManager.EntityTypes), reader.Item("EntityType")), MetaDataManager.EntityTypes)
                                currentTable = CreateMetaTable(reader)
                                MetaTables.Add(currentTable)
                                Dim readNext As Boolean = reader.NodeType = XmlNodeType.Element AndAlso reader.LocalName = "MainEntity"
                                Do
                                    If readNext Then reader.Read()
                                    readNext = True
                                    If reader.NodeType = XmlNodeType.Element Then
                                        l = reader.LocalName
                                        If l = "Field" Then
                                            Try
                                                Dim f As MetaField = CreateMetaField(reader, EntityType, currentTable)
                                            Catch ex As Exception
                                                ImportTablesWriteToLog("There was an unexpected error creating a field.  " & ex.ToString)
                                            End Try
                                        End If
                                    End If
                                Loop While Not reader.NodeType = XmlNodeType.EndElement OrElse Not reader.LocalName = "MainEntity"

                            Catch ex As Exception
                                ImportTablesWriteToLog("There was an unexpected error updating a main entity.  " & ex.ToString)
                            End Try

                        ' The type, file name and Base64 layout are only stored here. CreateLayout
                        ' decodes the layout later, once CreateSchema has built FieldTranslations.
                        Case "Layout"
                            Dim t As String = reader.Item("Type")
                            Dim x As String = reader.Item("Layout")
                            Dim name As String = reader.Item("Filename")
                            currentLayout = New MetaLayout
                            With currentLayout
                                .Name = name
                                .Type = t
                                .Layout64 = x
                            End With
                            MetaLayouts.Add(currentLayout)

                        ' Template bytes stay Base64 until CreateTemplate writes them to disk.
                        Case "Template"
                            Dim name As String = reader.Item("Filename")
                            Dim x As String = reader.Item("Template")
                            currentTemplate = New MetaTemplate
                            With currentTemplate
                                .Name = name
                                .Template64 = x
                            End With
                            MetaTemplates.Add(currentTemplate)

                    End Select
                End If
            Loop While Not reader.NodeType = XmlNodeType.None OrElse Not reader.LocalName = ""

        Catch ex As Exception
            MsgBox(ex.ToString & vbCrLf & vbCrLf)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the two private passes over the same text. Pass 1 makes sure every screen named in the
    ''' file exists, so pass 2 can index Screens by name without hitting a missing key. Pass 2 then
    ''' fills the screens and adds relationships and calculations. If the file cannot be read, or is
    ''' empty, neither pass runs, but "Complete" is still logged.
    ''' </summary>
    Public Sub CreateDesignerMetadata(ByVal File As String)
        Dim sr As StreamReader = Nothing
        Dim md As String = ""
        Try
            sr = New StreamReader(File)
            md = sr.ReadToEnd()
        Catch ex As Exception
            Me.ImportTablesWriteToLog("Could not load schema file.")
        Finally
            If sr IsNot Nothing Then sr.Close()
        End Try

        If Not String.IsNullOrEmpty(md) Then
            Me.CreateDesignerMetadata(md, 1)
            Me.CreateDesignerMetadata(md, 2)
        End If


        Me.ImportTablesWriteToLog("Complete")

    End Sub
    ''' <summary>
    ''' Creates the screens, relationships and calculations of the schema in the designer.
    ''' </summary>
    Private Sub CreateDesignerMetadata(ByVal XMLString As String, ByVal PassNumber As Integer)
        Dim xmlSetting As New XmlReaderSettings
        Dim reader As XmlReader

        Try
            ' Each pass creates a new reader over the string, so both passes see the whole
            ' document from the start. Errors outside the per-element handlers end the pass and
            ' are logged rather than shown.
            reader = XmlReader.Create(New StringReader(XMLString), xmlSetting)

            Dim l As String
            Dim m_Screen As Layout.Screen

            Do
                reader.Read()
                If reader.NodeType = XmlNodeType.Element Then
                    Select Case reader.LocalName
                        Case "Table"
                            Try
                                ' Only Screen elements inside a Table are handled here. The loop
                                ' stops at the Table's end tag, and anything else in the table is
                                ' skipped.
                                Do
                                    reader.Read()
                                    If reader.NodeType = XmlNodeType.Element Then
                                        l = reader.LocalName
                                        If l = "Screen" Then
                                            Try

                                                If PassNumber = 1 Then

                                                    ' An existing screen is left as it is in pass 1.
                                                    ' Pass 2 then decides whether to fill it by checking
                                                    ' whether it has a Table.
                                                    If Not Manager.LayoutManager.Screens.ContainsKey(reader.Item("Name")) Then
                                                        'We only care about this if the screen doesn't already exist.
                                                        Me.ImportTablesWriteToLog("Creating Empty Screen: " & reader.Item("Name"))
                                                        m_Screen = Manager.LayoutManager.AddScreen(reader.Item("Name"))
                                                    Else
                                                    End If


                                                ElseIf PassNumber = 2 Then

                                                    ' The lookup relies on pass 1 having added the
                                                    ' screen. It throws if that pass failed for this
                                                    ' name, and the catch below logs the error.
                                                    m_Screen = Manager.LayoutManager.Screens(reader.Item("Name"))

                                                    ' A screen that already has a Table is treated as
                                                    ' populated and is not overwritten. Only the empty
                                                    ' screens made in pass 1, or existing empty ones,
                                                    ' are deserialized from the file.
                                                    If m_Screen.Table Is Nothing Then
                                                        Me.ImportTablesWriteToLog("Populating Screen: " & reader.Item("Name"))
                                                        m_Screen.Deserialize(reader)
                                                    Else
                                                    End If

                                                End If


                                            Catch ex As Exception
                                                Me.ImportTablesWriteToLog("There was an unexpected error creating a screen.  " & ex.ToString)
                                            End Try
                                        End If
                                    End If
                                Loop While Not reader.NodeType = XmlNodeType.EndElement OrElse Not reader.LocalName = "Table"

                            Catch ex As Exception
                                Me.ImportTablesWriteToLog("There was an unexpected error creating the table.  " & ex.ToString)
                            End Try

                        Case "Relationship"
                            If PassNumber = 2 Then
                                'Relationships must go after meta data.
                                Try
                                    Me.ImportTablesWriteToLog("Evaluating Relationship: " & reader.Item("Name"))
                                    If Me.Manager.GetRelationship(reader.Item("Name")) Is Nothing Then
                                        Me.ImportTablesWriteToLog("Creating new relationship.")
                                        ' The Relationship constructor reads its own settings from
                                        ' the reader's current element. The checks below then
                                        ' decide whether the relationship is kept or dropped
                                        ' without a log entry.
                                        Dim rel As New Relationship(Me.Manager, reader)
                                        Dim allEntityTypes As New ArrayList
                                        For Each entityType As String In [Enum].GetNames(GetType(MetaDataManager.EntityTypes))
                                            allEntityTypes.Add(entityType)
                                        Next

                                        ' The relationship is kept only when the parent is a
                                        ' custom table, one of the three named built-in tables, or
                                        ' any EntityTypes member name, and the child table
                                        ' resolves. Otherwise it is dropped without a message.
                                        If (Not Me.Manager.CTM.CustomTable(rel.ParentTableName) Is Nothing _
                                            OrElse rel.ParentTableName = "Contact" _
                                            OrElse rel.ParentTableName = "Company" _
                                            OrElse rel.ParentTableName = "Group" _
                                            OrElse allEntityTypes.Contains(rel.ParentTableName)) _
                                            AndAlso rel.ChildTable IsNot Nothing Then
                                            Me.Manager.Relationships.Add(rel)
                                        End If

                                    Else
                                        Me.ImportTablesWriteToLog("Relationship already exists.")
                                    End If

                                Catch ex As Exception
                                    Me.ImportTablesWriteToLog("There was an unexpected error creating the relationship.  " & ex.ToString)
                                End Try
                            End If

                        Case "RelationshipCalculation"
                            If PassNumber = 2 Then
                                'Calculations must go after relationships.
                                Try
                                    Dim n As String = reader.Item("Name")
                                    Dim r As String = reader.Item("Relationship")
                                    Dim rf As String = reader.Item("ResultField")
                                    Dim cf As String = reader.Item("ChildField")
                                    ' Operation goes through CType from text, so the attribute has
                                    ' to hold the numeric value of Calculation.Operations. Text
                                    ' that will not convert throws, and the catch logs it.
                                    Dim op As Calculation.Operations = CType(reader.Item("Operation"), Calculation.Operations)

                                    ' Nothing is added when the relationship is not found or the
                                    ' result field is missing from the parent table. Only the
                                    ' result field is checked before the Calculation is built.
                                    If Me.Manager.GetCalculation(n) Is Nothing Then
                                        Dim rel As Relationship = Me.Manager.GetRelationship(r)
                                        If rel IsNot Nothing Then
                                            Dim resultField As Field = rel.ParentTable.GetField(rf)
                                            Dim childField As Field = rel.ChildTable.GetField(cf)
                                            Dim operation As Calculation.Operations = op
                                            If resultField IsNot Nothing Then
                                                Dim c As New Calculation(Me.Manager, n, rel, resultField, childField, operation)
                                                Me.Manager.Calculations.Add(c)
                                            End If

                                        End If


                                    Else
                                        Me.ImportTablesWriteToLog("Calculation already exists.")
                                    End If
                                Catch ex As Exception
                                    Me.ImportTablesWriteToLog("There was an unexpected error creating the calculation.  " & ex.ToString)
                                End Try
                            End If

                    End Select
                End If
            Loop While Not reader.NodeType = XmlNodeType.None OrElse Not reader.LocalName = ""

        Catch ex As Exception
            Me.ImportTablesWriteToLog("There was a problem creating metadata.  " & ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Tables, Layouts and Templates are the caller's selections from this object's lists. Contains
    ''' compares instances, because these classes do not override Equals, so the caller must pass
    ''' the same objects GetMetaData produced. Tables and fields are created first, because layout
    ''' conversion reads the FieldTranslations they fill.
    ''' </summary>
    Public Sub CreateSchema(ByVal Tables As ArrayList, ByVal Layouts As ArrayList, ByVal Templates As ArrayList)
        Dim t As MetaTable
        Dim e As ACTEntity
        Dim mf As MetaField
        Dim f As Field
        ' Schema change notifications are held off while tables and fields are added and resumed
        ' before the file writing below. Per-table and per-field errors are caught inside the
        ' loop, so the resume call is reached after them.
        Me.Manager.ActFwk.Fields.SuspendSchemaChangeNotification()
        Globals.DefaultPersonalSettings = Me.DefaultPersonalSettings

        For Each t In Me.MetaTables
            If Tables.Contains(t) Then
                Try
                    ' A table is looked up by its internal TableName and created only when it is
                    ' missing. An existing table still gets any missing fields added below.
                    e = Me.Manager.ATM.ACTEntity(t.TableName)
                    If e Is Nothing Then
                        Me.ImportTablesWriteToLog("Creating New Table: " & t.TableDisplayName)
                        e = Me.CreateNewTable(t)
                    Else
                        Me.ImportTablesWriteToLog("Table Already Exists: " & t.TableName)
                    End If

                    ' No fields are added to Activity, History, Note or Opportunity entities, even
                    ' when the file lists fields for them.
                    If e.EntityType = MetaDataManager.EntityTypes.Activity OrElse _
                        e.EntityType = MetaDataManager.EntityTypes.History OrElse _
                        e.EntityType = MetaDataManager.EntityTypes.Note OrElse _
                        e.EntityType = MetaDataManager.EntityTypes.Opportunity _
                    Then

                    Else
                        ' The separator is written at the current level, and the 1 indents the
                        ' field messages that follow. The blank entry after the loop brings the
                        ' level back.
                        Me.ImportTablesWriteToLog("------------------------------------------------------------", 1)
                        ' MetafieldComparer orders display names in reverse, so fields are created
                        ' in descending name order. For example, "Zone" is created before "Area".
                        t.MetaFields.Sort(New MetafieldComparer)
                        For Each mf In t.MetaFields
                            Try
                                ' Fields are matched by display name. A field that already exists
                                ' is not changed; its name is only recorded for layout
                                ' translation.
                                f = e.GetField(mf.FieldDisplayName)

                                If f Is Nothing Then
                                    Me.ImportTablesWriteToLog("Creating New Field: " & mf.FieldDisplayName)
                                    mf.ParentEntity = e
                                    ' CreateNewField returns Nothing for entity types it does not
                                    ' handle. In that case no translation is recorded, and layouts
                                    ' keep the old name for that field.
                                    Dim nf As Act.Framework.Database.FieldDescriptor = Me.CreateNewField(mf)

                                    If Not nf Is Nothing Then

                                        If Not mf.SQLFieldName Is Nothing Then
                                            If Not FieldTranslations.ContainsKey(mf.SQLFieldName) Then

                                                ' New fields map to "table.column" from the
                                                ' descriptor, while existing fields below map to
                                                ' f.Name. The ContainsKey check keeps the first
                                                ' mapping when two fields share a SQL name.
                                                FieldTranslations.Add(mf.SQLFieldName, nf.TableName & "." & nf.ColumnName)

                                            End If
                                        End If

                                    End If

                                Else
                                    If Not mf.SQLFieldName Is Nothing Then
                                        If Not FieldTranslations.ContainsKey(mf.SQLFieldName) Then

                                            FieldTranslations.Add(mf.SQLFieldName, f.Name)

                                        End If
                                    End If
                                    Me.ImportTablesWriteToLog("Field Already Exists: " & mf.FieldDisplayName)

                                End If
                            Catch ex As Exception
                                Me.ImportTablesWriteToLog("There was an error creating a field: " & ex.ToString)
                            End Try
                        Next
                        Me.ImportTablesWriteToLog("", -1)
                    End If
                Catch ex As Exception
                    Me.ImportTablesWriteToLog("There was an error creating a table: " & ex.ToString)
                End Try

            End If
        Next

        Me.Manager.ActFwk.Fields.ResumeSchemaChangeNotification()


        ' The layout and template files are written after all fields exist, so every translation
        ' is available when the layouts are rewritten.
        For Each l As MetaLayout In Me.MetaLayouts
            If Layouts.Contains(l) Then
                CreateLayout(l.Type, l.Layout64, l.Name)
            End If
        Next

        For Each tmpl As MetaTemplate In Me.MetaTemplates
            If Templates.Contains(tmpl) Then
                CreateTemplate(tmpl.Name, tmpl.Template64)
            End If
        Next

    End Sub

    Private Sub CreateLayout(ByVal Entity As String, ByVal Layout64 As String, ByVal FileName As String)
        ' The payload is treated as UTF-8 text so that field names can be replaced in it as
        ' strings. Invalid Base64 throws here, before anything is logged or written, and the
        ' exception reaches CreateSchema's caller.
        Dim decoded As String = System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(Layout64))


        Me.ImportTablesWriteToLog("Creating New Layout File: " & FileName)
        ' Layouts go into the folder that holds the metadata file. IsInFolder rejects names such
        ' as "..\x" or rooted paths that would resolve outside that folder.
        Dim layoutFolder As String = System.IO.Path.GetDirectoryName(Globals.MetadataFile) & "\"
        Dim layoutFullPath As String = layoutFolder & FileName
        If Not IsInFolder(layoutFolder, layoutFullPath) Then
            Me.ImportTablesWriteToLog("The layout file name is not valid: " & FileName)
            Return
        End If
        ' StreamWriter creates the file, or replaces an existing one, before any conversion is
        ' attempted. If conversion then fails, the file is left empty or partly written.
        Dim sw As New StreamWriter(layoutFullPath)


        Try
            Me.ImportTablesWriteToLog("Translating Old Field Names To New Field Names")

            ' Both the old and new names are Base64-encoded before matching. The layout text holds
            ' its field references in that encoded form, so a plain name would not match.
            Dim FieldStrings As New Hashtable
            For Each key As String In Me.FieldTranslations.Keys
                FieldStrings.Add(Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(key)), Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Me.FieldTranslations(key).ToString)))
            Next

            Me.ImportTablesWriteToLog("Replacing Data")
            ' Each translation replaces every occurrence of its encoded old name across the whole
            ' layout text. Hashtable enumeration order decides which replacement runs first.
            For Each key As String In FieldStrings.Keys
                decoded = decoded.Replace(key, FieldStrings(key).ToString)
            Next

            Me.ImportTablesWriteToLog("Writing New Layout File")
            sw.Write(decoded)
            sw.Close()
        Catch ex As Exception
            Me.ImportTablesWriteToLog("There was an error converting the layout: " & ex.ToString)
        End Try


    End Sub

    ''' <summary>
    ''' Writes a template's bytes into the workgroup's Templates folder. Unlike layouts, an existing
    ''' file is never overwritten, and "Completed" is logged even when the write was skipped or
    ''' failed.
    ''' </summary>
    Private Sub CreateTemplate(ByVal Filename As String, ByVal Template64 As String)

        ' Decoding happens before the try block, so invalid Base64 throws to CreateSchema's caller
        ' instead of being logged.
        Dim bytes() As Byte = Convert.FromBase64String(Template64)
        Dim TemplateFolder As String = Me.Manager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Templates\"
        Dim TemplateFullPath As String = TemplateFolder & Filename

        Me.ImportTablesWriteToLog("Creating Template File " & Filename)
        Try
            If Not IsInFolder(TemplateFolder, TemplateFullPath) Then
                Me.ImportTablesWriteToLog("The template file name is not valid.  Skipping")
            ElseIf Not File.Exists(TemplateFullPath) Then

                ' OpenWrite is only reached after File.Exists returned False, so it creates a new
                ' file here.
                Dim info As New FileInfo(TemplateFullPath)
                Dim fs As FileStream = info.OpenWrite
                fs.Write(bytes, 0, bytes.Length)
                fs.Close()
            Else
                Me.ImportTablesWriteToLog("Template already exists.  Skipping")
            End If

        Catch ex As Exception
            Me.ImportTablesWriteToLog("There was an error creating the template: " & ex.ToString)

        End Try
        Me.ImportTablesWriteToLog("Completed Creating Template")


    End Sub

    ''' <summary>
    ''' Both paths are made absolute, which resolves any ".." parts, and then the target must lie
    ''' strictly inside the folder. For example, folder "C:\T\" with "C:\T\..\x.bin" resolves to
    ''' "C:\x.bin" and fails. "C:\T\a.bin" passes.
    ''' </summary>
    Private Shared Function IsInFolder(ByVal folder As String, ByVal filePath As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(folder)
        ' The trailing separator stops a sibling such as "C:\T2\a" from matching the root "C:\T".
        If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then root &= System.IO.Path.DirectorySeparatorChar
        Dim target As String = System.IO.Path.GetFullPath(filePath)
        ' Requiring the target to be longer than the root rejects the folder itself, for example
        ' an empty file name. The comparison ignores case, as Windows paths do.
        Return target.Length > root.Length AndAlso target.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function


    ''' <summary>
    ''' Builds a MetaTable from the current Table or MainEntity element. Missing or unparseable
    ''' flags stay False. The reader moves only when the element has content. After a Picture it
    ''' rests on the node following that element; otherwise it rests on the first child node it
    ''' read.
    ''' </summary>
    Private Function CreateMetaTable(ByVal reader As XmlReader) As MetaTable
        Dim tn As String = reader.Item("Name")
        Dim dn As String = reader.Item("DisplayName")
        Dim Contact As Boolean = False
        Dim Company As Boolean = False
        Dim Group As Boolean = False
        Dim Opp As Boolean = False
        Dim ShowInMenu As Boolean = False
        Dim ShowInLookupMenu As Boolean = False
        Dim p As Image = Nothing

        Boolean.TryParse(reader.Item("Contact"), Contact)
        Boolean.TryParse(reader.Item("Company"), Company)
        Boolean.TryParse(reader.Item("Group"), Group)
        Boolean.TryParse(reader.Item("Opportunity"), Opp)
        Boolean.TryParse(reader.Item("ShowListViewInMenu"), ShowInMenu)
        Boolean.TryParse(reader.Item("ShowInLookupMenu"), ShowInLookupMenu)

        ' Only the first child is checked, so a Picture child is recognised only when it comes
        ' first.
        If Not reader.IsEmptyElement Then
            reader.Read()
            If reader.Name = "Picture" Then
                ' ReadElementString reads the Base64 text and moves past the Picture end tag,
                ' which is the position the caller's readNext logic expects.
                Dim s As String = reader.ReadElementString("Picture")
                Dim b As Byte() = Convert.FromBase64String(s)
                p = Image.FromStream(New MemoryStream(b))
            End If
        End If

        Dim newTable As New MetaTable
        With newTable
            .TableName = tn
            .TableDisplayName = dn
            .LinkContact = Contact
            .LinkCompany = Company
            .LinkGroup = Group
            .LinkOpportunity = Opp
            .ShowInLookupMenu = ShowInLookupMenu
            .ShowListViewInMenu = ShowInMenu
            .Picture = p
        End With
        Return newTable
    End Function

    ''' <summary>
    ''' Builds a MetaField from the current Field element and appends it to MetaTable when one is
    ''' given. It also reads an optional PicklistItems child. The reader is left on the last node
    ''' this method read, and the caller's loop continues from there.
    ''' </summary>
    Private Function CreateMetaField(ByVal reader As XmlReader, ByVal EntityType As MetaDataManager.EntityTypes, ByVal MetaTable As MetaTable) As MetaField
        Dim f As Act.Framework.Database.FieldDescriptor = Nothing
        Dim name As String = ""
        Dim d_name As String = ""
        Dim sqlfieldname As String = ""
        Dim field_type As Act.Framework.Database.FieldDataType = 1
        Dim defaultvalue As String = ""
        Dim maxlength As String = ""
        Dim limittolist As Boolean = False
        Dim tracking As Boolean = False
        Dim dropdown As Boolean = False
        Dim picklistname As String = ""
        Dim multiselect As Boolean = False
        Dim typeahead As Boolean = False
        Dim precl As Integer = 8
        Dim precr As Integer = 4
        Dim ShowDescription As Boolean = False
        Dim allowblank As Boolean = True

        ' ACTFieldType must be a whole number from 0 to 255. Other text makes CByte throw, and the
        ' caller logs the failed field.
        field_type = CType(CByte(reader.Item("ACTFieldType")), Act.Framework.Database.FieldDataType)
        defaultvalue = reader.Item("DefaultValue")
        Boolean.TryParse(reader.Item("IsTracked"), tracking)
        name = reader.Item("Alias")
        sqlfieldname = reader.Item("SQLFieldName")


        d_name = reader.Item("DisplayName")
        maxlength = reader.Item("MaxLength")
        Integer.TryParse(reader.Item("PrecisionLeft"), precl)
        Integer.TryParse(reader.Item("PrecisionRight"), precr)
        Boolean.TryParse(reader.Item("Dropdown"), dropdown)
        picklistname = reader.Item("PicklistName")
        Boolean.TryParse(reader.Item("IsLimitToList"), limittolist)
        Boolean.TryParse(reader.Item("IsMultiSelect"), multiselect)
        Boolean.TryParse(reader.Item("IsTypeAhead"), typeahead)
        Boolean.TryParse(reader.Item("ShowDescription"), ShowDescription)
        ' TryParse writes False when it fails. The Nothing check keeps the True default when the
        ' AllowBlank attribute is absent.
        If Not reader.Item("AllowBlank") Is Nothing Then Boolean.TryParse(reader.Item("AllowBlank"), allowblank)


        Dim newField As New MetaField
        With newField
            .EntityType = EntityType
            .Name = name
            .FieldAlias = name
            .SQLFieldName = sqlfieldname
            .FieldDisplayName = d_name
            .FieldType = field_type
            .DefaultValue = defaultvalue
            .IsTracked = tracking
            .MaxLength = maxlength
            .PrecisionLeft = precl
            .PrecisionRight = precr
            .Dropdown = dropdown
            .PicklistName = picklistname
            .IsLimitToList = limittolist
            .IsMultiSelect = multiselect
            .IsTypeAhead = typeahead
            .ShowDescription = ShowDescription
            .AllowBlank = allowblank
        End With

        If Not reader.IsEmptyElement Then
            reader.Read()
            ' A picklist is attached only when the first child is PicklistItems. Dropdown fields
            ' without it have no MetaPicklist, so CreateNewField does not assign a picklist to
            ' them.
            If reader.Name = "PicklistItems" Then
                Dim pckl As MetaPicklist = New MetaPicklist
                pckl.PicklistName = picklistname

                pckl.MetaPickListItems = New List(Of MetaPicklist.MetaPicklistItem)


                newField.MetaPicklist = pckl

                reader.Read()
                ' The check catches an empty list written with an end tag (the next node is its
                ' end) or one that sits directly before the Field. Otherwise each node is taken as
                ' an item whose Name and Description come from attributes. The element name is not
                ' checked.
                If Not (reader.NodeType = XmlNodeType.EndElement OrElse reader.Name = "Field") Then
                    Do

                        Dim f3 As New MetaPicklist.MetaPicklistItem
                        f3.Name = reader.Item("Name")
                        f3.Description = reader.Item("Description")

                        pckl.MetaPickListItems.Add(f3)

                        ' For example, <PicklistItems><I Name="A"/><I Name="B"/></PicklistItems>
                        ' adds A, then B, and stops on the PicklistItems end tag. This works
                        ' because each item is a single empty element.
                        reader.Read()
                    Loop While Not ((reader.NodeType = XmlNodeType.EndElement AndAlso reader.Name = "PicklistItems") OrElse (reader.Name = "PicklistItems" AndAlso reader.IsEmptyElement))
                End If
            End If
        End If

        If Not MetaTable Is Nothing Then MetaTable.MetaFields.Add(newField)


        Return newField
    End Function

    ''' <summary>
    ''' The Contact, Company and Group flags are combined into one ParentEntity bit mask. For
    ''' instance, Contact and Group set with Company clear yields Contact Or Group. A cleared flag
    ''' contributes 0 to the mask.
    ''' </summary>
    Private Function CreateNewTable(ByVal MetaTable As MetaTable) As CustomTable
        Dim ct As CustomTable = _
        Me.Manager.CTM.CreateNewTable( _
         MetaTable.TableName _
         , MetaTable.TableDisplayName _
         , CType(IIf(MetaTable.LinkContact, Act.Framework.CustomEntities.ParentEntity.Contact, 0), Act.Framework.CustomEntities.ParentEntity) Or _
             CType(IIf(MetaTable.LinkCompany, Act.Framework.CustomEntities.ParentEntity.Company, 0), Act.Framework.CustomEntities.ParentEntity) Or _
             CType(IIf(MetaTable.LinkGroup, Act.Framework.CustomEntities.ParentEntity.Group, 0), Act.Framework.CustomEntities.ParentEntity) _
         )
        ct.Image = MetaTable.Picture
        ct.ShowListView = MetaTable.ShowListViewInMenu
        ct.ShowInLookupMenu = MetaTable.ShowInLookupMenu


        ' Menu entries are added only for flags the new table actually has, using the table's name
        ' in the command path and its display name as the caption.
        If ct.ShowInLookupMenu Then
            'Add lookup menu item
            Dim u As New UIHelper(Manager)
            u.AddMenuItem("Lookup/" & ct.Name, ct.DisplayName, New Act.UI.CommandHandler(AddressOf u.mnuCSELookup), "Opport&unities")
        End If


        If ct.ShowListView Then
            'Add view menu item
            Dim u As New UIHelper(Manager)
            u.AddMenuItem("View/" & ct.Name, ct.DisplayName & " List", New Act.UI.CommandHandler(AddressOf u.mnuCSEList), "Mini-c&alendar")
        End If

        Return ct
    End Function

    ''' <summary>
    ''' Creates one field in the host schema and returns its descriptor, or Nothing for an entity
    ''' type with no creation branch. Phone fields on built-in record types take the phone-template
    ''' route. Every other field gets a descriptor, type-specific settings, a save and a refresh of
    ''' the owning entity's field list.
    ''' </summary>
    Private Function CreateNewField(ByVal MetaField As MetaField) As Act.Framework.Database.FieldDescriptor
        Dim f As Act.Framework.Database.FieldDescriptor = Nothing

        ' Field type codes 100 to 105 are stored as Character before anything else reads
        ' FieldType. For example, a field read with type 103 is created as a Character field.
        Select Case MetaField.FieldType
            Case 100
                MetaField.FieldType = MetaDataManager.FieldDataTypes.Character
            Case 101
                MetaField.FieldType = MetaDataManager.FieldDataTypes.Character
            Case 103
                MetaField.FieldType = MetaDataManager.FieldDataTypes.Character
            Case 104
                MetaField.FieldType = MetaDataManager.FieldDataTypes.Character
            Case 105
                MetaField.FieldType = MetaDataManager.FieldDataTypes.Character
            Case 102
                MetaField.FieldType = MetaDataManager.FieldDataTypes.Character
        End Select

        If MetaField.FieldType = MetaDataManager.FieldDataTypes.Phone AndAlso MetaField.EntityType <> MetaDataManager.EntityTypes.CustomEntity Then
            'Phone fields are created through a phone template for the record type. A custom table's
            ' phone field has no record type, and its table adds it below as any other field.
            Dim fieldname As String = MetaField.FieldDisplayName
            ' The framework names a template's field with " Phone" added, so a trailing " Phone"
            ' is removed first. "Mobile Phone" and "Mobile" both become template "Mobile" and
            ' field "Mobile Phone". The length check leaves a name that is exactly " Phone"
            ' unchanged.
            If MetaField.FieldDisplayName.Length > 6 AndAlso MetaField.FieldDisplayName.Substring(MetaField.FieldDisplayName.Length - 6) = " Phone" Then
                fieldname = fieldname.Substring(0, MetaField.FieldDisplayName.Length - 6)
            End If
            Dim rt As Act.Framework.RecordType

            Select Case MetaField.EntityType
                Case MetaDataManager.EntityTypes.Contact
                    rt = Act.Framework.RecordType.Contact
                Case MetaDataManager.EntityTypes.Company
                    rt = Act.Framework.RecordType.Company
                Case MetaDataManager.EntityTypes.Group
                    rt = Act.Framework.RecordType.Group
            End Select

            'create the new template
            Dim tp As New Act.Framework.Database.PhoneTemplate(fieldname, rt)

            Me.ImportTablesWriteToLog("Saving Field")
            'save the new template
            Me.Manager.ActFwk.Templates.Save(tp)


            'get the new descriptor
            Me.Manager.ActFwk.Fields.RefreshSchema()
            ' The schema and the entity's descriptor list are refreshed before the lookup, so the
            ' field the template created can be found by name.
            Me.Manager.ATM(MetaField.EntityType).RefreshFieldDescriptorList()
            f = Me.Manager.ActFwk.Fields.GetFields(rt)(fieldname & " Phone")

            'Set its required property.
            Me.Manager.ATM.SetRequired(f, Not MetaField.AllowBlank)
            Me.Manager.ActFwk.Fields.Save(f)

            ImportTablesWriteToLog("Field created sucessfully.")

            Return f

        Else
            ' Custom tables add the field through their own AddField, using the entity
            ' CreateSchema stored in ParentEntity. Contact, Company and Group build a new
            ' descriptor for their record type. Opportunity and other types leave f as Nothing.
            If MetaField.EntityType = MetaDataManager.EntityTypes.CustomEntity Then
                f = CType(MetaField.ParentEntity, CustomTable). _
                     AddField(MetaField.FieldDisplayName, MetaField.FieldAlias, MetaField.FieldDisplayName, CType(CByte(MetaField.FieldType), Act.Framework.Database.FieldDataType), False)
            ElseIf MetaField.EntityType = MetaDataManager.EntityTypes.Contact Then
                f = New Act.Framework.Database.FieldDescriptor(MetaField.FieldDisplayName, MetaField.FieldDisplayName, Act.Framework.RecordType.Contact, CType(CByte(MetaField.FieldType), Act.Framework.Database.FieldDataType))
            ElseIf MetaField.EntityType = MetaDataManager.EntityTypes.Company Then
                f = New Act.Framework.Database.FieldDescriptor(MetaField.FieldDisplayName, MetaField.FieldDisplayName, Act.Framework.RecordType.Company, CType(CByte(MetaField.FieldType), Act.Framework.Database.FieldDataType))
            ElseIf MetaField.EntityType = MetaDataManager.EntityTypes.Group Then
                f = New Act.Framework.Database.FieldDescriptor(MetaField.FieldDisplayName, MetaField.FieldDisplayName, Act.Framework.RecordType.Group, CType(CByte(MetaField.FieldType), Act.Framework.Database.FieldDataType))
            ElseIf MetaField.EntityType = MetaDataManager.EntityTypes.Opportunity Then

            End If

            If Not f Is Nothing Then
                f.Name = MetaField.FieldDisplayName
                If MetaField.DefaultValue <> "" Then
                    Me.Manager.CTM.SetDefaultValue(f, MetaField.DefaultValue)
                End If
                Me.Manager.ATM.SetRequired(f, Not MetaField.AllowBlank)

                Select Case MetaField.FieldType
                    Case MetaDataManager.FieldDataTypes.Character
                        ' MaxLength is kept as text and converted here. An empty or non-numeric
                        ' value throws, and CreateSchema logs it as a field error, so that field
                        ' is not saved.
                        Me.Manager.CTM.SetMaxLength(f, CType(MetaField.MaxLength, Integer))

                        ' When a picklist with the same name already exists, it is reused as it
                        ' is, and the items read from the file are not added to it.
                        If MetaField.Dropdown Then
                            If Not MetaField.MetaPicklist Is Nothing Then
                                'Set PickList
                                If Not Me.Manager.ActFwk.PickLists.GetPickList(MetaField.PicklistName) Is Nothing Then
                                    'picklist already exists

                                    Me.ImportTablesWriteToLog("Picklist already exists.  Using existing picklist.")


                                    Me.Manager.CTM.AssignPicklist( _
                                        f _
                                        , MetaField.PicklistName _
                                        , MetaField.IsLimitToList _
                                        , MetaField.IsMultiSelect _
                                        , MetaField.IsTypeAhead _
                                        , MetaField.ShowDescription)

                                Else
                                    'build the picklist
                                    Me.ImportTablesWriteToLog("Creating a new picklist.")
                                    ' A new Value picklist gets every item from the file and is
                                    ' saved before the field is linked to it, so the assignment
                                    ' names a picklist that already exists.
                                    Dim picklist As Act.Framework.PickLists.PickList = Me.Manager.ActFwk.PickLists.CreatePickList(Act.Framework.PickLists.PickListType.Value, MetaField.PicklistName)
                                    For Each picklistitem As MetaPicklist.MetaPicklistItem In MetaField.MetaPicklist.MetaPickListItems
                                        Me.ImportTablesWriteToLog("Adding new picklist item: " & picklistitem.Name)
                                        picklist.Items.Add(New Act.Framework.PickLists.PickListItem(picklistitem.Name, picklistitem.Description))
                                    Next
                                    Me.Manager.ActFwk.PickLists.UpdatePickList(picklist)
                                    'Add the field to the picklist

                                    Me.Manager.CTM.AssignPicklist( _
                                        f _
                                        , MetaField.PicklistName _
                                        , MetaField.IsLimitToList _
                                        , MetaField.IsMultiSelect _
                                        , MetaField.IsTypeAhead _
                                        , MetaField.ShowDescription)

                                    Me.ImportTablesWriteToLog("Picklist created sucessfully.")

                                End If


                            End If

                        End If
                    ' A precision failure is logged, and the field is still saved with whatever
                    ' precision it had.
                    Case MetaDataManager.FieldDataTypes.Decimal
                        Try
                            Me.Manager.CTM.SetPrecision(f, MetaField.PrecisionLeft, MetaField.PrecisionRight)
                        Catch ex As Exception
                            Me.ImportTablesWriteToLog("Could not set precision on the field.  " & ex.ToString)
                        End Try
                End Select


                Me.ImportTablesWriteToLog("Saving Field")
                Me.Manager.ActFwk.Fields.Save(f)

                ' After the save the schema is refreshed. A custom table also gets the descriptor
                ' added to its own list, while built-in entities reload their descriptor list from
                ' the refreshed schema.
                Me.Manager.ActFwk.Fields.RefreshSchema()
                If MetaField.EntityType = MetaDataManager.EntityTypes.CustomEntity Then
                    CType(MetaField.ParentEntity, CustomTable).AddFieldToList(f)
                Else
                    Me.Manager.ATM(MetaField.EntityType).RefreshFieldDescriptorList()
                End If

                ImportTablesWriteToLog("Field created sucessfully.")

                Return f
            Else
                Return Nothing
            End If
        End If
    End Function

#Region " Defaulted Value Methods "

#Region " Log "
    ''' <summary>
    ''' Writes to the log.
    ''' </summary>
    ''' <param name="msg">Message to be written to the log.</param>
    ''' <param name="ModifyIndent">-1 will decrement the indent level by one after writing the message.  1 will increment the indent level by one after writing the message.</param>
    ''' <remarks>The message is always written with the current indent level; the level is changed by ModifyIndent afterwards.</remarks>
    Private Sub ImportTablesWriteToLog(ByVal msg As String, Optional ByVal ModifyIndent As Integer = 0)

        ' For example, with u = 2 the message "x" becomes two tabs plus "x" in ImportLog. The list
        ' box shows the timestamp before those tabs.
        For i As Integer = 0 To ((Me.u - 1))
            msg = vbTab & msg
        Next
        Me.ImportLog &= msg & vbCrLf
        msg = Now.ToString & " - " & msg
        Me.lstLogs.Items.Add(msg)
        ' Selecting the last entry keeps the newest message in view. DoEvents lets the list
        ' repaint during a long import run on the UI thread.
        Me.lstLogs.SelectedIndex = Me.lstLogs.Items.Count - 1
        Application.DoEvents()
        Me.u += ModifyIndent
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Holds one parsed table and the fields the parser kept for it until CreateSchema uses them.
    ''' </summary>
    Public Class MetaTable

        Private _MetaFields As List(Of MetaField) = Nothing
        Private _Image As Image

        Public Property TableName() As String
        Public Property TableDisplayName() As String
        Public Property LinkContact() As Boolean
        Public Property LinkCompany() As Boolean
        Public Property LinkGroup() As Boolean
        Public Property LinkOpportunity() As Boolean
        Public Property ShowListViewInMenu() As Boolean
        Public Property ShowInLookupMenu() As Boolean

        ''' <summary>
        ''' The field list is created on first read, so callers can add to it without a null check
        ''' unless it was set to Nothing.
        ''' </summary>
        Public Property MetaFields() As List(Of MetaField)
            Get
                If _MetaFields Is Nothing Then _MetaFields = New List(Of MetaField)
                Return _MetaFields
            End Get
            Set(ByVal value As List(Of MetaField))
                _MetaFields = value
            End Set
        End Property

        Public Property Picture() As Image
            Get
                Return _Image
            End Get
            Set(ByVal value As Image)
                _Image = value
            End Set
        End Property


    End Class

    ''' <summary>
    ''' Stores a picklist's name and items parsed from a field's PicklistItems child. CreateNewField
    ''' uses the items only when no picklist with that name already exists.
    ''' </summary>
    Public Class MetaPicklist
        Public Class MetaPicklistItem
            Public Property Name() As String
            Public Property Description() As String
        End Class

        Public Property PicklistName() As String
        Public Property MetaPickListItems() As List(Of MetaPicklistItem)
    End Class

    ''' <summary>
    ''' Holds one parsed field as read from the file. CreateSchema sets ParentEntity just before
    ''' creation, and CreateNewField may rewrite FieldType, so instances are changed during import.
    ''' </summary>
    Public Class MetaField
        'Properties
        Public Property EntityType() As MetaDataManager.EntityTypes
        Public Property ParentEntity() As ACTEntity
        Public Property Name() As String = ""
        Public Property FieldAlias() As String = ""
        Public Property FieldDisplayName() As String = ""
        Public Property SQLFieldName() As String = ""

        Private _FieldType As Act.Framework.Database.FieldDataType = 1
        ''' <summary>
        ''' The value is stored as the framework's field type through a byte conversion, so only
        ''' values from 0 to 255 can be held. The getter converts back to the designer's enum.
        ''' </summary>
        Public Property FieldType() As MetaDataManager.FieldDataTypes
            Get
                Return _FieldType
            End Get
            Set(ByVal value As MetaDataManager.FieldDataTypes)
                _FieldType = CType(CByte(value), Act.Framework.Database.FieldDataType)
            End Set
        End Property

        Public Property DefaultValue() As String = ""
        Public Property IsTracked() As Boolean = False
        Public Property MaxLength() As String = ""
        Public Property PrecisionLeft() As Integer = 8
        Public Property PrecisionRight() As Integer = 4
        Public Property Dropdown() As Boolean = False
        Public Property PicklistName() As String = ""
        Public Property IsLimitToList() As Boolean = False
        Public Property IsMultiSelect() As Boolean = False
        Public Property IsTypeAhead() As Boolean = False
        Public Property ShowDescription() As Boolean = False
        Public Property AllowBlank() As Boolean = True
        Public Property MetaPicklist() As MetaPicklist


    End Class

    ''' <summary>
    ''' File name, type and Base64 layout text for one layout, kept undecoded until CreateLayout
    ''' runs.
    ''' </summary>
    Public Class MetaLayout
        Public _Name As String
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        Public Type As String
        Public Layout64 As String
    End Class

    ''' <summary>
    ''' File name and Base64 bytes for one template, written by CreateTemplate only when the target
    ''' file does not already exist.
    ''' </summary>
    Public Class MetaTemplate
        Public _Name As String
        Public Property Name() As String
            Get
                Return Me._Name
            End Get
            Set(ByVal value As String)
                Me._Name = value
            End Set
        End Property

        Public Template64 As String

    End Class

    ''' <summary>
    ''' Reverses the display-name order that CompareTo gives: a result of 1 becomes -1 and the
    ''' reverse, while 0 stays 0. For example, comparing "B" with "A" returns -1, so "B" sorts
    ''' first.
    ''' </summary>
    Public Class MetafieldComparer
        Implements IComparer(Of MetaField)
        Public Function Compare(ByVal x As MetaField, ByVal y As MetaField) As Integer Implements System.Collections.Generic.IComparer(Of MetaField).Compare
            Dim i As Integer
            i = x.FieldDisplayName.CompareTo(y.FieldDisplayName)

            If i = 1 Then
                i = -1
            ElseIf i = -1 Then
                i = 1
            End If

            Return i
        End Function
    End Class

End Class
