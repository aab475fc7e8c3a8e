' Holds and persists the designer's metadata for an Act database. This covers custom-table
' relationships, calculations, table and main-entity field settings, layouts, templates and
' scripts, plus per-user grid settings and licence state. Saving builds one XML document in
' LoadXmlWriter and stores it on the designer contact through DesignerUserController. It then
' writes the document to the workgroup Layouts file, plain or wrapped in an encrypted envelope
' when a selected table or script is locked, and copies it to a backup under Reports. Loading
' prefers the copy on the designer contact, falls back to the file and its backups, and routes
' everything through Deserialize, which fills the lazily created managers. Personal settings
' resolve relationship and table names against that loaded state, so metadata must be loaded
' before personal settings.
Option Explicit On

Imports System.IO
Imports Act.Framework
Imports Act.Framework.Database
Imports System.Web
Imports System.Text
Imports System.Xml
Imports Act.UI.Core

Public Class MetaDataManager

#Region "Private Variables"
  ''' <summary>
  ''' Nothing when running without a user interface; Activate checks it to choose the non-UI path.
  ''' </summary>
  Private _ActUI As Act.UI.ActApplication
  ''' <summary>
  ''' Both file fields hold the full paths built by their property setters, never the short names
  ''' passed in.
  ''' </summary>
  Private _MetadataFile As String
  Private _MetadataBackupFile As String
  ''' <summary>
  ''' The table, layout and script managers are created on first read by their properties and
  ''' receive this instance.
  ''' </summary>
  Private _ATM As ACTTableManager
  Private _CTM As CustomTableManager
  Private _LayoutManager As Layout.LayoutManager
  ''' <summary>
  ''' Created eagerly, unlike the calculations list. Deserialize and CreateNewRelationship append to
  ''' it, and no load path clears it first.
  ''' </summary>
  Private _Relationships As New List(Of Relationship)
  Private _Calculations As List(Of Calculation)
  Private _ScriptManager As Scripting.ScriptManager
  Private _ActFwk As Act.Framework.ActFramework
  ''' <summary>
  ''' Set from the Version attribute of the metadata root during Deserialize and compared with this
  ''' assembly's version by VerifyVersion.
  ''' </summary>
  Private _MetadataVersion As String
  ''' <summary>
  ''' Cached results of the DesignerUser and DesignerContact lookups.
  ''' </summary>
  Private _DesignerUser As Act.Framework.Users.User
  Private _DesignerUserContact As Act.Framework.Contacts.Contact
  ''' <summary>
  ''' Bit set of UserPermissionsList values filled by SetPermissionsFlags and tested by
  ''' CanIUserPermission.
  ''' </summary>
  Public UserPermissions As MetaDataManager.UserPermissionsList
  ''' <summary>
  ''' Set to True when loaded metadata names a newer version than this assembly; Deserialize then
  ''' stops reading the rest of the document.
  ''' </summary>
  Friend DeserializedFailedVersionProblem As Boolean = False
#End Region

#Region "Constructors"
  ''' <summary>
  ''' Only stores the framework and UI objects, and nothing is loaded until LoadMetaData is called.
  ''' ActUI may be Nothing for non-UI use.
  ''' </summary>
  Public Sub New(ByVal ActFwk As Act.Framework.ActFramework, ByVal ActUI As Act.UI.ActApplication)
    _ActFwk = ActFwk
    _ActUI = ActUI
  End Sub
#End Region

#Region "Properties"

  Public ReadOnly Property MetadataVersion As String
    Get
      Return _MetadataVersion
    End Get
  End Property

  Public ReadOnly Property ActFwk As Act.Framework.ActFramework
    Get
      Return _ActFwk
    End Get
  End Property

  Public ReadOnly Property ActUI As Act.UI.ActApplication
    Get
      Return _ActUI
    End Get
  End Property

  Public Property MetadataFile As String
    Get
      Return _MetadataFile
    End Get
    Set(ByVal Value As String)
      ' The value is taken as a file name inside the workgroup's Layouts folder, so assigning the
      ' getter's full path back would nest the prefix. For example, "Metadata.draravan.xml"
      ' becomes <workgroup>\Layouts\Metadata.draravan.xml.
      _MetadataFile = ActFwk.SupplementalFileManager.Workgroup.Path & "\Layouts\" & Value
    End Set
  End Property

  Public Property MetadataBackupFile As String
    Get
      Return _MetadataBackupFile
    End Get
    Set(ByVal value As String)
      ' Wraps the value with a fixed prefix and an .env extension in the Reports folder.
      ' LoadMetaData's default "Metadata.draravan.xml.bak" yields
      ' <workgroup>\Reports\DoNotDelete-Metadata.draravan.xml.bak.env.
      _MetadataBackupFile = ActFwk.SupplementalFileManager.Workgroup.Path & "\Reports\DoNotDelete-" & value & ".env"
    End Set
  End Property

  ''' <summary>
  ''' Each manager property creates its object on first read and returns that same instance
  ''' afterwards, so all callers share one set of table definitions.
  ''' </summary>
  Public ReadOnly Property ATM As ACTTableManager
    Get
      If _ATM Is Nothing Then _ATM = New ACTTableManager(Me)
      Return _ATM
    End Get
  End Property

  Public ReadOnly Property CTM As CustomTableManager
    Get
      If _CTM Is Nothing Then _CTM = New CustomTableManager(Me)
      Return _CTM
    End Get
  End Property

  Public ReadOnly Property LayoutManager As Layout.LayoutManager
    Get
      If _LayoutManager Is Nothing Then _LayoutManager = New Layout.LayoutManager(Me)
      Return _LayoutManager
    End Get
  End Property

  Public Property ScriptManager As Scripting.ScriptManager
    Get
      ' Built with the framework and UI objects as well as this instance. The setter lets a caller
      ' replace it, and assigning Nothing causes a fresh one to be built on the next read.
      If _ScriptManager Is Nothing Then _ScriptManager = New Scripting.ScriptManager(ActFwk, ActUI, Me)
      Return _ScriptManager
    End Get
    Set(ByVal Value As Scripting.ScriptManager)
      _ScriptManager = Value
    End Set
  End Property

#End Region

#Region "Version Check"
  Private Function VerifyVersion() As Boolean
    Dim VersionNumber As Version
    Dim VersionString As String = MetadataVersion
    Dim AssemblyVersion As Version = System.Reflection.Assembly.GetAssembly(GetType(Globals)).GetName.Version

    Try
      VersionNumber = New Version(VersionString)

      If VersionNumber > AssemblyVersion Then
        Return False
      End If

      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
#End Region

#Region "Calclations"
  ''' <summary>
  ''' Created on first read, so callers never receive Nothing.
  ''' </summary>
  Public ReadOnly Property Calculations As List(Of Calculation)
    Get
      If _Calculations Is Nothing Then _Calculations = New List(Of Calculation)
      Return _Calculations
    End Get
  End Property

  Public Sub AddCalculation(ByVal c As Calculation)
    Calculations.Add(c)
  End Sub

  ''' <summary>
  ''' Removes by reference; a calculation that is not in the list is ignored.
  ''' </summary>
  Public Sub DeleteCalculation(ByVal c As Calculation)
    Calculations.Remove(c)
  End Sub

  ''' <summary>
  ''' Returns the first calculation whose Name equals the argument, or Nothing when none does.
  ''' </summary>
  Public Function GetCalculation(ByVal Name As String) As Calculation
    Dim c As Calculation
    For Each c In Calculations
      If c.Name = Name Then Return c
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Collects calculations whose relationship has the given table as parent or child, compared by
  ''' object reference. Calculations without a relationship are skipped, and an empty list comes
  ''' back when none match.
  ''' </summary>
  Public Function GetCalculations(ByVal CustomTable As CustomTable) As List(Of Calculation)
    Dim TempList As New List(Of Calculation)
    Dim c As Calculation
    For Each c In Calculations
      If c IsNot Nothing AndAlso c.Relationship IsNot Nothing Then
        If c.Relationship.ParentTable Is CustomTable OrElse c.Relationship.ChildTable Is CustomTable Then
          TempList.Add(c)
        End If
      End If
    Next
    Return TempList
  End Function

#End Region

#Region "Save Metadata"
  ''' <summary>
  ''' Saves custom entities, main entities and global scripts with empty selection lists. For custom
  ''' tables and calculations an empty list means every one; for templates and layouts it means
  ''' none.
  ''' </summary>
  Public Sub Save(ByVal FileName As String, ByVal Description As String)
    Save(FileName, Description, True, True, True, New ArrayList, New ArrayList, New ArrayList, New ArrayList)
  End Sub

  ''' <summary>
  ''' Order matters. A .bak copy is taken first so the catch block can restore it, the lock scan
  ''' decides the output format, and the history copy goes to the designer contact. Only then is the
  ''' file written and mirrored to MetadataBackupFile.
  ''' </summary>
  Public Sub Save(ByVal Filename As String, ByVal Description As String, ByVal IncludeCustomEntities As Boolean, ByVal IncludeMainEntities As Boolean, ByVal IncludeGlobalACTScripts As Boolean, ByVal CustomEntitiesToSave As ArrayList, ByVal TemplatesToSave As ArrayList, ByVal LayoutsToSave As ArrayList, ByVal ScriptsToSave As ArrayList)
    Try
      ' FileInfo.Length throws for a missing file, so a first save skips the backup silently. An
      ' empty file is not copied either, so it cannot overwrite an existing .bak.
      Dim f As New FileInfo(Filename)
      If f.Length > 0 Then
        '''' Create Backup
        IO.File.Copy(Filename, Filename & ".bak", True)
      End If
    Catch ex As Exception
    End Try

    Try
      '''' STUFF FOR LOCKED STATUS GOES HERE
      Dim HasLocked As Boolean = False
      If IncludeCustomEntities Then
        If (CustomEntitiesToSave.Count > 0) Then
          For Each CustomTableName As String In CustomEntitiesToSave
            Dim t As CustomTable = CTM.CustomTable(CustomTableName)
            If t.IsLocked Then HasLocked = True
          Next
        Else
          For Each t As CustomTable In CTM.CustomTables
            If t.IsLocked Then HasLocked = True
          Next
        End If
      End If

      ' Script locks are checked only when no table lock was found, since the result can no longer
      ' change.
      If (Not HasLocked) AndAlso IncludeGlobalACTScripts Then
        ' Matching is by script name: each selected name is compared against every script, so
        ' duplicate names in the selection do no harm.
        If (ScriptsToSave.Count > 0) Then
          For Each ScriptName As String In ScriptsToSave
            For Each s As Scripting.Script In ScriptManager.Scripts
              If (s.Name = ScriptName) Then
                If s.IsLocked Then
                  HasLocked = True
                End If
              End If
            Next
          Next
        Else
          For Each s As Scripting.Script In ScriptManager.Scripts
            If s.IsLocked Then HasLocked = True
          Next
        End If
      End If

      ' A failure storing the history copy is logged but does not stop the file save.
      Try
        SerializeToHistory(Description, IncludeCustomEntities, IncludeMainEntities, IncludeGlobalACTScripts, CustomEntitiesToSave, TemplatesToSave, LayoutsToSave, ScriptsToSave)
      Catch ex As Exception
        Log.WriteToLog("There was a problem saving the metadata to the Designer contact record.", ex, Log.DiagnosticLevel.ErrorLog)
      End Try

      ' Locked content goes through SerializeEncrypted. Load recognises that envelope by its exact
      ' opening text.
      If HasLocked Then
        SerializeEncrypted(Filename, Description, IncludeCustomEntities, IncludeMainEntities, IncludeGlobalACTScripts, CustomEntitiesToSave, TemplatesToSave, LayoutsToSave, ScriptsToSave)
      Else
        Serialize(Filename, Description, IncludeCustomEntities, IncludeMainEntities, IncludeGlobalACTScripts, CustomEntitiesToSave, TemplatesToSave, LayoutsToSave, ScriptsToSave)
      End If

      ' Copies the new file over the Reports backup, which LoadMetaData uses when the main file is
      ' missing.
      File.Copy(Filename, MetadataBackupFile, True)

    Catch ex As Exception
      ' Any failure in the scan, the serialization or the backup copy is logged and shown to the
      ' user. The pre-save .bak is then copied back over the file.
      Log.WriteToLog("There was an error saving the changes that you made to the layouts folder.  Please make sure that your database is shared correctly and try again.", ex, Log.DiagnosticLevel.ErrorLog, 3, False)
      MsgBox("There was an error saving the changes that you made to the layouts folder.  Please make sure that your database is shared correctly and try again.", MsgBoxStyle.Critical, "Problem Saving")

      Try
        IO.File.Copy(Filename & ".bak", Filename, True)
      Catch ex2 As Exception
      End Try
    End Try
  End Sub

  ''' <summary>
  ''' Writes the plain metadata straight to the file as UTF-8. The Finally closes the writer even if
  ''' LoadXmlWriter throws part way, and Save then restores the .bak.
  ''' </summary>
  Private Sub Serialize(ByVal Filename As String, ByVal Description As String, ByVal IncludeCustomEntities As Boolean, ByVal IncludeMainEntities As Boolean, ByVal IncludeGlobalACTScripts As Boolean, ByVal CustomEntitiesToSave As ArrayList, ByVal TemplatesToSave As ArrayList, ByVal LayoutsToSave As ArrayList, ByVal ScriptsToSave As ArrayList)
    Dim xw As New XmlTextWriter(Filename, System.Text.Encoding.UTF8)
    Try
      LoadXmlWriter(xw, Description, IncludeCustomEntities, IncludeMainEntities, IncludeGlobalACTScripts, CustomEntitiesToSave, TemplatesToSave, LayoutsToSave, ScriptsToSave)
    Finally
      xw.Close()
    End Try
  End Sub

  ''' <summary>
  ''' Builds the full metadata XML in memory and encrypts it. The result is stored, HTML-encoded, in
  ''' the Data attribute of a single root element marked Type="Locked", alongside the assembly
  ''' version.
  ''' </summary>
  Private Sub SerializeEncrypted(ByVal Filename As String, ByVal Description As String, ByVal IncludeCustomEntities As Boolean, ByVal IncludeMainEntities As Boolean, ByVal IncludeGlobalACTScripts As Boolean, ByVal CustomEntitiesToSave As ArrayList, ByVal TemplatesToSave As ArrayList, ByVal LayoutsToSave As ArrayList, ByVal ScriptsToSave As ArrayList)
    Dim sb As New StringBuilder
    Dim sw As New StringWriter(sb)
    Dim xw As New XmlTextWriter(sw)

    LoadXmlWriter(xw, Description, IncludeCustomEntities, IncludeMainEntities, IncludeGlobalACTScripts, CustomEntitiesToSave, TemplatesToSave, LayoutsToSave, ScriptsToSave)

    ' With UTF-8 and WriteStartDocument, the file starts with the XML declaration followed
    ' directly by the root element. That is the exact prefix Load tests for before calling
    ' LoadEncrypted.
    Dim xw2 As New XmlTextWriter(Filename, System.Text.Encoding.UTF8)
    xw2.WriteStartDocument()

    xw2.WriteStartElement("WelvoViaDesigner")
    xw2.WriteAttributeString("Type", "Locked")
    xw2.WriteAttributeString("Version", GetType(MetaDataManager).Assembly.GetName.Version.ToString)
    xw2.WriteAttributeString("Creator", "")
    xw2.WriteAttributeString("Data", System.Web.HttpUtility.HtmlEncode(Encryption.EncryptUnicode(sb.ToString, "ENCRYPTION_KEY_PLACEHOLDER")))
    xw2.WriteEndElement()

    xw2.WriteEndDocument()
    xw2.Flush()
    xw2.Close()
  End Sub

  ''' <summary>
  ''' Produces the same XML as the file save, unencrypted, and hands it to DesignerUserController to
  ''' store on the designer contact. LoadMetaData reads that copy back before any file.
  ''' </summary>
  Private Sub SerializeToHistory(ByVal Description As String, ByVal IncludeCustomEntities As Boolean, ByVal IncludeMainEntities As Boolean, ByVal IncludeGlobalACTScripts As Boolean, ByVal CustomEntitiesToSave As ArrayList, ByVal TemplatesToSave As ArrayList, ByVal LayoutsToSave As ArrayList, ByVal ScriptsToSave As ArrayList)
    Dim sb As New System.Text.StringBuilder
    Dim sw As New System.IO.StringWriter(sb)
    Dim xw As New XmlTextWriter(sw)

    LoadXmlWriter(xw, Description, IncludeCustomEntities, IncludeMainEntities, IncludeGlobalACTScripts, CustomEntitiesToSave, TemplatesToSave, LayoutsToSave, ScriptsToSave)
    Dim uc As New DesignerUserController(Me)
    uc.SaveDesignerMetadata(sb.ToString)

  End Sub

  ''' <summary>
  ''' Writes the complete document used by all three save paths: a MetadataManager root carrying the
  ''' version and global settings, then relationships, calculations, custom tables, main entities,
  ''' templates, layouts and scripts, in that order. Because the root attributes come first,
  ''' Deserialize runs its version check before anything else. The writer is closed at the end, so
  ''' callers read the StringBuilder or file only afterwards.
  ''' </summary>
  Private Sub LoadXmlWriter(ByRef xw As XmlTextWriter, ByVal Description As String, ByVal IncludeCustomEntities As Boolean, ByVal IncludeMainEntities As Boolean, ByVal IncludeGlobalACTScripts As Boolean, ByVal CustomEntitiesToSave As ArrayList, ByVal TemplatesToSave As ArrayList, ByVal LayoutsToSave As ArrayList, ByVal ScriptsToSave As ArrayList)
    xw.WriteStartDocument()
    xw.WriteStartElement("MetadataManager")
    ' Stamped with this assembly's version. VerifyVersion on a later load refuses metadata stamped
    ' newer than the reading assembly.
    xw.WriteAttributeString("Version", GetType(MetaDataManager).Assembly.GetName.Version.ToString)
    xw.WriteAttributeString("Description", Description)
    xw.WriteAttributeString("ShowNavBarGroups", CStr(Globals.ShowNavBarGroups))
    xw.WriteAttributeString("AllowSolutionPlace", CStr(Globals.AllowSolutionPlace))
    ' Deserialize reverses this with HtmlDecode, so the encode and decode must stay paired.
    xw.WriteAttributeString("DefaultPersonalSettings", System.Web.HttpUtility.HtmlEncode(Globals.DefaultPersonalSettings))
    If IncludeCustomEntities Then
      ' Every relationship is written regardless of the selection; only calculations and tables
      ' are filtered.
      For Each r As Relationship In Relationships
        r.Serialize(xw)
      Next
      For Each c As Calculation In Calculations
        ' With an empty selection every calculation is written. Otherwise a calculation is kept
        ' when its relationship's parent or child table name is in the selection, either as
        ' written or in upper case, and calculations with no relationship are left out. Example:
        ' the selection {"ORDERS"} keeps a calculation whose child table is named "Orders".
        If CustomEntitiesToSave.Count = 0 OrElse (c.Relationship IsNot Nothing AndAlso ((CustomEntitiesToSave.Contains(c.Relationship.ParentTableName) OrElse CustomEntitiesToSave.Contains(c.Relationship.ChildTableName)) OrElse CustomEntitiesToSave.Contains(c.Relationship.ParentTableName.ToUpper) OrElse CustomEntitiesToSave.Contains(c.Relationship.ChildTableName.ToUpper))) Then
          c.Serialize(xw)
        End If
      Next
      For Each t As CustomTable In CTM.CustomTables
        ' Tables are matched by exact name only, unlike the upper-case fallback in the calculation
        ' filter above.
        If (CustomEntitiesToSave.Count = 0 OrElse CustomEntitiesToSave.Contains(t.Name)) Then t.Serialize(xw)
      Next
    End If

    If IncludeMainEntities Then
      For Each e As ACTTable In ATM.ACTEntities
        e.Serialize(xw)
      Next
    End If

    ' Each template file is embedded whole as Base64 in an attribute, stored under its bare file
    ' name without the path.
    For Each TemplateFilename As String In TemplatesToSave
      Dim b() As Byte = GetFileAsBytes(TemplateFilename)
      Dim base64 As String = Convert.ToBase64String(b)
      xw.WriteStartElement("Template")
      xw.WriteAttributeString("Filename", IO.Path.GetFileName(TemplateFilename))
      xw.WriteAttributeString("Template", base64)
      xw.WriteEndElement()
    Next

    ' Layout files that do not exist are skipped silently. The text is re-encoded as UTF-8 before
    ' Base64.
    For Each LayoutFilename As String In LayoutsToSave
      If File.Exists(LayoutFilename) Then
        Dim sr As New System.IO.StreamReader(LayoutFilename)
        Dim Layout As String = sr.ReadToEnd
        sr.Close()

        ' The extension picks the entity type; any other extension leaves "?".
        Dim LayoutType As String = "?"
        Select Case IO.Path.GetExtension(LayoutFilename)
          Case ".cly"
            LayoutType = "Contact"
          Case ".aly"
            LayoutType = "Company"
          Case ".gly"
            LayoutType = "Group"
          Case ".oly"
            LayoutType = "Opportunity"
        End Select

        Dim base64 As String = Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(Layout))

        xw.WriteStartElement("Layout")
        xw.WriteAttributeString("Type", LayoutType)
        xw.WriteAttributeString("Layout", base64)
        xw.WriteAttributeString("Filename", IO.Path.GetFileName(LayoutFilename))
        xw.WriteEndElement()
      End If
    Next

    If IncludeGlobalACTScripts Then
      ScriptManager.Serialize(xw, ScriptsToSave)
    End If

    ' Closes the root element and the writer. For the in-memory callers the StringBuilder still
    ' holds the text after the StringWriter is closed.
    xw.WriteEndElement()
    xw.WriteEndDocument()
    xw.Flush()
    xw.Close()
  End Sub

  ''' <summary>
  ''' Reads the file in 1025-byte chunks, since b(1024) has indices 0 to 1024, into an ArrayList and
  ''' converts that back to a Byte array. A full chunk means more may follow; a short read ends the
  ''' loop and the buffer is trimmed to the bytes read. Example: a 2100-byte file gives reads of
  ''' 1025, 1025 and 50, and the last chunk is cut to 50 bytes. A 0-byte file trims the buffer to an
  ''' empty array.
  ''' </summary>
  Private Function GetFileAsBytes(ByVal Filename As String) As Byte()
    Dim f As New FileInfo(Filename)
    Dim fs As FileStream = f.OpenRead
    Dim b(1024) As Byte
    Dim bytesRead As Integer
    Dim returnArray As New ArrayList
    bytesRead = 0

    bytesRead = fs.Read(b, 0, b.Length)
    Do While bytesRead = 1025
      returnArray.AddRange(b)
      Array.Clear(b, 0, b.Length)
      bytesRead = fs.Read(b, 0, b.Length)
    Loop

    ReDim Preserve b(bytesRead - 1)
    returnArray.AddRange(b)

    fs.Close()
    Return CType(returnArray.ToArray(GetType(Byte)), Byte())
  End Function
#End Region

#Region "Load Metadata"
  ''' <summary>
  ''' Returns True after any path that reaches a load, even if the load itself only logged an error.
  ''' It also returns True when no candidate file exists at all. It returns False only when copying
  ''' the newest candidate fails or the outer handler catches an error.
  ''' </summary>
  Public Function LoadMetaData() As Boolean
    Try
      ' Comparing Nothing to "" is True in Visual Basic, so these defaults apply on the first
      ' call; the setters then turn them into full paths.
      If MetadataFile = "" Then MetadataFile = "Metadata.draravan.xml"
      If MetadataBackupFile = "" Then MetadataBackupFile = "Metadata.draravan.xml.bak"

      Dim uc As New DesignerUserController(Me)

      ' The copy stored on the designer contact wins; when it is present, no file is read.
      Dim DesignerMetadata As String = uc.GetDesignerMetadata
      If Not String.IsNullOrEmpty(DesignerMetadata) Then
        LoadEncryptedFromString(DesignerMetadata)
        Return True
      End If

      If File.Exists(MetadataFile) Then
        Try
          Dim ff As New FileInfo(MetadataFile)
          ' A file under 100 bytes is treated as damaged and replaced by the .bak that Save
          ' writes, if one exists, before loading.
          If ff.Length < 100 Then
            If File.Exists(MetadataFile & ".bak") Then
              Log.WriteToLog("There was a problem with the metadata file.  Attempting to use a backup", Log.DiagnosticLevel.WarningLog)
              File.Copy(MetadataFile & ".bak", MetadataFile, True)
            End If
          End If
        Catch ex As Exception
          Log.WriteToLog("There was a problem loading the metadata file, or restoring the backup.", ex, Log.DiagnosticLevel.ErrorLog)
        End Try
        Log.WriteToLog("Loading metadata: " & MetadataFile, Log.DiagnosticLevel.InfoLog)
        Load(MetadataFile)
      Else
        Log.WriteToLog("Cannot find XML File.  Looking for backup", Log.DiagnosticLevel.InfoLog)
        ' When the main file is missing, the Reports backup is tried first. Next comes the same
        ' backup path with ".draravan" removed, and last a search of the main file's folder.
        If File.Exists(MetadataBackupFile) Then
          File.Copy(MetadataBackupFile, MetadataFile)
          Load(MetadataFile)
        ElseIf (Not MetadataBackupFile Is Nothing) AndAlso File.Exists(MetadataBackupFile.Replace(".draravan", "")) Then
          File.Copy(MetadataBackupFile.Replace(".draravan", ""), MetadataFile)
          Load(MetadataFile)
        Else
          ' Collects every .xml file in the folder whose full path contains the metadata stem,
          ' keyed by path, with its last write time.
          Dim Dir As String = IO.Path.GetDirectoryName(MetadataFile)
          Dim Files As New Hashtable

          For Each f As String In Directory.GetFiles(Dir)
            If f.Contains("Metadata.draravan") AndAlso Path.GetExtension(f) = ".xml" Then
              Files.Add(f, File.GetLastWriteTime(f))
            End If
          Next

          If Files.Count > 0 Then
            Dim FileName As String = ""
            Dim fileDate As Date = DateTime.MinValue

            ' Keeps the newest by write time. The running maximum starts at DateTime.MinValue, so
            ' the first real file replaces it, and any later time replaces an earlier one.
            For Each s As String In Files.Keys
              If Date.Parse(CStr(Files(s))).CompareTo(fileDate) > 0 Then
                FileName = s
                fileDate = CType(Files(s), Date)
              End If
            Next

            If FileName.Length > 0 Then
              Try
                ' The newest candidate is copied to the fixed name in the same folder before
                ' MetadataFile is loaded.
                File.Copy(FileName, Dir & "\Metadata.draravan.xml", True)
                Load(MetadataFile)
              Catch ex As Exception
                Log.WriteToLog("There was a problem loading the metadata file, or restoring the backup.", ex, Log.DiagnosticLevel.ErrorLog)
                Return False
              End Try
            End If

            ' All candidates collected above are deleted once the copy and load are done.
            For Each d As String In Files.Keys
              File.Delete(d)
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
  ''' Reads the whole file and strips Chr(1), which XML 1.0 does not allow and which would make the
  ''' reader throw. It then chooses the encrypted or plain path by the exact opening text that
  ''' SerializeEncrypted writes. A missing file is ignored, and errors are only logged.
  ''' </summary>
  Private Sub Load(ByVal Filename As String)
    Try
      If (File.Exists(Filename)) Then
        Dim sr As New StreamReader(Filename)
        Dim XMLString As String = sr.ReadToEnd
        sr.Close()

        XMLString = XMLString.Replace(Chr(1), "")

        If XMLString.StartsWith("<?xml version=""1.0"" encoding=""utf-8""?><WelvoViaDesigner Type=""Locked""") Then
          LoadEncrypted(Filename)
        Else
          Deserialize(XMLString)
        End If

      End If
    Catch ex As Exception
      Log.WriteToLog("There was an error loading the metadata.", ex, Log.DiagnosticLevel.ErrorLog)
    End Try
  End Sub

  ''' <summary>
  ''' Re-reads the file without Load's Chr(1) cleanup, because LoadEncryptedFromString does its own.
  ''' </summary>
  Private Sub LoadEncrypted(ByVal Filename As String)
    Try
      Dim sr As New StreamReader(Filename)
      Dim XMLString As String = sr.ReadToEnd
      sr.Close()
      LoadEncryptedFromString(XMLString)
    Catch ex As Exception
      Log.WriteToLog("There was an error loading the metadata.", ex, Log.DiagnosticLevel.ErrorLog)
    End Try
  End Sub

  ''' <summary>
  ''' Accepts either the envelope XML, whose root Data attribute holds the encrypted text, or a bare
  ''' encrypted string, which is decrypted whole. The decrypted text is then parsed by Deserialize,
  ''' and any error is only logged.
  ''' </summary>
  Private Sub LoadEncryptedFromString(ByVal XMLString As String)
    Try
      Dim UnEncryptedXML As String = ""

      If XMLString.StartsWith("<?xml") Then
        Log.WriteToEventLog("Loading from XML")

        XMLString = XMLString.Replace(Chr(1), "")

        Dim xRS As New XmlReaderSettings

        Dim xr As XmlReader = XmlReader.Create(New StringReader(XMLString), xRS)

        ' Reads to the end of input: after the last node, Read returns False and leaves NodeType
        ' None with an empty name, which ends the loop. Only the envelope root element sets
        ' UnEncryptedXML, so input without one reaches Deserialize as an empty string.
        Do
          xr.Read()
          If xr.NodeType = XmlNodeType.Element Then
            Dim xName As String = xr.LocalName
            Select Case xName
              Case "WelvoViaDesigner"
                UnEncryptedXML = xr("Data")
                UnEncryptedXML = Encryption.Decrypt(UnEncryptedXML, "")
            End Select
          End If
        Loop While Not (xr.NodeType = XmlNodeType.None AndAlso xr.LocalName = "")
      Else
        Log.WriteToEventLog("Loading directly")
        UnEncryptedXML = Encryption.Decrypt(XMLString, "")
      End If

      Deserialize(UnEncryptedXML)
    Catch ex As Exception
      Log.WriteToLog("There was an error loading the metadata.", ex, Log.DiagnosticLevel.ErrorLog)
    End Try
  End Sub

  ''' <summary>
  ''' Makes a single forward pass over the metadata, dispatching each element by name. The same
  ''' reader is passed to the owning object's Deserialize, which continues from the current
  ''' position. Unknown elements are skipped.
  ''' </summary>
  Private Sub Deserialize(ByVal XMLString As String)
    Dim xr As XmlReader = XmlReader.Create(New StringReader(XMLString), New XmlReaderSettings)

    Do
      xr.Read()
      If xr.NodeType = xmlnodetype.Element Then
        Select Case xr.LocalName
          Case "MetadataManager"
            Dim boolVal As Boolean
            If Boolean.TryParse(xr("ShowNavBarGroups"), boolVal) Then _
              Globals.ShowNavBarGroups = boolVal

            If Boolean.TryParse(xr("AllowSolutionPlace"), boolVal) Then _
              Globals.AllowSolutionPlace = boolVal

            _MetadataVersion = xr("Version")

            Globals.DefaultPersonalSettings = HttpUtility.HtmlDecode(xr("DefaultPersonalSettings"))

            ' On a version mismatch the flag is set and reading stops, so no tables, relationships
            ' or scripts from this document are applied. Choosing Yes exits the application and
            ' starts the updater from the program folder.
            If Not VerifyVersion() Then
              DeserializedFailedVersionProblem = True
              Log.WriteToLog("Your version of WelvoVia Designer is not current for your database.  You will not see certain tabs until you update.  Run WelvoVia Update or contact your system administrator for assistance.", Log.DiagnosticLevel.ErrorLog, False)
              If (MsgBox("Your version of WelvoVia Designer is not current for your database.  You will not see certain tabs until you update.  Run WelvoVia Update or contact your system administrator for assistance.  Would you like to start the update now?", MsgBoxStyle.YesNo, "Update Required") = MsgBoxResult.Yes) Then
                MsgBox("Click the Check Designer for Updates button and then Apply", MsgBoxStyle.OkOnly, "Update")
                Application.Exit()
                Process.Start(Globals.ProgramFilesFolder & "\UpdateHarness.exe")
              End If
              Exit Do
            End If

          ' Only tables already known to CTM take settings from the file; unknown names are
          ' skipped.
          Case "Table"
            Dim n As String = CStr(xr("Name"))
            Dim t As CustomTable = CTM.CustomTable(n)
            If Not t Is Nothing Then t.Deserialize(xr)

          Case "Relationship"
            'Create the relationship object and add to the list
            Dim r As New Relationship(Me, xr)
            ' Kept only when its parent is a known custom table or one of the five built-in entity
            ' names listed, and its child table resolved. Otherwise the relationship is dropped
            ' without a log entry.
            If (Not CTM.CustomTable(r.ParentTableName) Is Nothing OrElse r.ParentTableName = "Contact" OrElse r.ParentTableName = "Company" OrElse r.ParentTableName = "Group" OrElse r.ParentTableName = "Activity" OrElse r.ParentTableName = "Opportunity") AndAlso r.ChildTable IsNot Nothing Then Relationships.Add(r)

          Case "RelationshipCalculation"
            ' Calculations are appended without checking for an existing one with the same name.
            Dim c As New Calculation(Me)
            c.Deserialize(XR)
            Calculations.Add(c)

          Case "MainEntity"
            Dim n2 As String = CStr(xr("Name"))
            ' The EntityType attribute holds the integer value of EntityTypes, so the enum's
            ' numbers must stay as they are for existing files.
            Dim EntityType As MetaDataManager.EntityTypes = CType(CInt(xr("EntityType")), EntityTypes)
            ' Reads until the closing MainEntity tag, applying each Field element to the matching
            ' field of that entity. Fields the entity lacks are ignored.
            Do
              xr.Read()
              Select Case xr.LocalName
                Case "Field"
                  Dim n As String = CStr(xr("Name"))
                  If Not Me.ATM(EntityType) Is Nothing Then
                    Dim f As Field = Me.ATM(EntityType).FieldDescriptor(n)
                    If Not f Is Nothing Then f.Deserialize(xr)
                  End If
              End Select
            Loop While Not ((xr.NodeType = xmlnodetype.EndElement AndAlso xr.Name = "MainEntity"))


          Case "Scripts"
            ScriptManager.Deserialize(xr)

        End Select
      End If

    Loop While Not (xr.NodeType = xmlnodetype.None AndAlso xr.LocalName = "")

  End Sub

#End Region

#Region "Relationships"
  ''' <summary>
  ''' Returns the live list, so callers that add or remove through it change what is saved.
  ''' </summary>
  Public ReadOnly Property Relationships As List(Of Relationship)
    Get
      Return _Relationships
    End Get
  End Property

  ''' <summary>
  ''' Returns the first relationship whose name or clean name equals the argument, or Nothing.
  ''' Personal settings and related-field columns are resolved through this.
  ''' </summary>
  Public Function GetRelationship(ByVal Name As String) As Relationship
    For Each r As Relationship In Relationships
      If r.RelationshipName = Name OrElse r.RelationshipNameClean = Name Then Return r
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Resolves or creates the foreign-key field on the child table and the display field on the
  ''' parent. It then picks or creates a screen, builds the relationship and adds it to the list.
  ''' Failures return Nothing, mostly with a log entry, so callers must check the result.
  ''' </summary>
  Public Function CreateNewRelationship(ByVal RelationshipName As String, ByVal ParentTableType As EntityTypes, ByVal ParentTableName As String, ByVal ChildTableName As String, ByVal ForeignKey As String, ByVal DisplayNameField As String, ByVal ScreenName As String) As Relationship
    Dim ct As CustomTable = CTM.CustomTable(ChildTableName)

    Dim ParentTable As ACTEntity
    If ParentTableType = EntityTypes.CustomEntity Then
      ParentTable = CTM.CustomTable(ParentTableName)
    Else
      ParentTable = ATM(ParentTableType)
    End If

    Dim fd As Field = Nothing
    Try
      ' A blank key or the literal "NOT USED" means no foreign-key field. A key that the child
      ' table lacks is created as a character field of maximum length 36, saved through the
      ' framework and registered with the table.
      If Not Trim(ForeignKey) = "" AndAlso Not ForeignKey = "NOT USED" Then
        fd = ct.GetField(ForeignKey)
        If fd Is Nothing Then
          Dim fdd As FieldDescriptor = CTM.CustomTable(ChildTableName).AddField(ForeignKey, ForeignKey, ForeignKey, (FieldDataType.Character), False)
          CTM.SetMaxLength(fdd, 36, False)
          ActFwk.Fields.Save(fdd)
          fd = CTM.CustomTable(ChildTableName).AddFieldToList(fdd)
        End If
      End If
    Catch ew As Exception
      Log.WriteToLog("There was an error creating the foreign key field.  Relationship not created.", ew, Log.DiagnosticLevel.ErrorLog)
      Return Nothing
    End Try

    Dim df As Field = Nothing
    Try
      ' The display field is required. A missing one is created, with maximum length 200, only on
      ' a custom parent; a built-in parent returns Nothing instead.
      If Not Trim(DisplayNameField) = "" Then
        df = ParentTable.FieldDescriptor(DisplayNameField)
        If df Is Nothing Then
          If ParentTableType = EntityTypes.CustomEntity Then
            Dim fdd As FieldDescriptor = CTM.CustomTable(ParentTableName).AddField(DisplayNameField, DisplayNameField, DisplayNameField, (FieldDataType.Character), False)
            CTM.SetMaxLength(fdd, 200, False)
            ActFwk.Fields.Save(fdd)
            df = CTM.CustomTable(ParentTableName).AddFieldToList(fdd)
          Else
            Log.WriteToLog("Cannot create a new field for a non-custom entity.  Relationship not created.", Log.DiagnosticLevel.ErrorLog)
            Return Nothing
          End If
        End If
      Else
        Log.WriteToLog("Display Name cannot be blank.  Relationship not created.", Log.DiagnosticLevel.ErrorLog)
        Return Nothing
      End If
    Catch eb As Exception
      Log.WriteToLog("There was an error creating the display field.  Relationship not created.", eb, Log.DiagnosticLevel.ErrorLog)
      Return Nothing
    End Try

    ' Proceeds when the parent is Contact, Company or Group with no foreign key, or when the
    ' foreign-key field has a descriptor. Every other combination returns Nothing with no log
    ' entry. Example: an Opportunity parent with key "NOT USED" leaves fd Nothing and falls
    ' through to Nothing.
    If ((ParentTableName = "Contact" OrElse ParentTableName = "Company" OrElse ParentTableName = "Group") AndAlso fd Is Nothing) OrElse (fd IsNot Nothing AndAlso fd.FieldDescriptor IsNot Nothing) Then
      Try
        ' Without a screen name, the child table's first screen is used. If it has none, a new
        ' screen named after the table's display name is created and bound to it.
        If ScreenName = "" Then
          If ct.Screens.Count = 0 Then
            Dim s As Layout.Screen = LayoutManager.AddScreen(ct.DisplayName)
            s.Table = ct
            ScreenName = s.Name
          Else
            ScreenName = ct.Screens(0).Name
          End If
        End If

        Dim r As Relationship
        ' The constructor overload depends on whether a foreign-key field exists.
        If Not fd Is Nothing Then
          r = New Relationship(Me, RelationshipName, ParentTableName, ChildTableName, fd, df, ScreenName)
        Else
          r = New Relationship(Me, RelationshipName, ParentTableName, ChildTableName, df, ScreenName)
        End If
        If Not r Is Nothing Then AddRelationship(r)
        Return r
      Catch ec As Exception
        Log.WriteToLog("There was an error creating the relationship.", ec, Log.DiagnosticLevel.ErrorLog)
      End Try
    End If

    Return Nothing
  End Function

  ''' <summary>
  ''' No duplicate check is made, so the same relationship can be added twice.
  ''' </summary>
  Public Sub AddRelationship(ByVal r As Relationship)
    Relationships.Add(r)
  End Sub

  ''' <summary>
  ''' Clears the back-links on the display and foreign-key fields before removal, so those fields no
  ''' longer refer to the deleted relationship.
  ''' </summary>
  Public Sub DeleteRelationship(ByVal r As Relationship)
    If r.ParentTableDisplayField IsNot Nothing Then r.ParentTableDisplayField.Relationship = Nothing
    If r.ChildTableField IsNot Nothing Then r.ChildTableField.Relationship = Nothing

    Relationships.Remove(r)
  End Sub

  ''' <summary>
  ''' The display field is looked up by name on the parent table. A blank screen name keeps the
  ''' current screen.
  ''' </summary>
  Public Sub ModifyRelationship(ByVal Relationship As Relationship, ByVal Name As String, ByVal DisplayFieldName As String, ByVal ScreenName As String)
    Relationship.RelationshipName = Name
    Relationship.SetParentTableDisplayField(Relationship.ParentTable.GetField(DisplayFieldName))
    If ScreenName <> "" Then Relationship.ScreenName = ScreenName
  End Sub

  ''' <summary>
  ''' List order is the order in which relationships are saved and written to personal settings. A
  ''' relationship not yet in the list is simply appended.
  ''' </summary>
  Public Sub MoveRelationshipToEnd(ByVal Relationship As Relationship)
    Relationships.Remove(Relationship)
    Relationships.Add(Relationship)
  End Sub

#End Region

#Region "Personal Settings"
  ''' <summary>
  ''' Captures the current grid layout as the default. It then saves the full metadata so the
  ''' default travels in the DefaultPersonalSettings attribute.
  ''' </summary>
  Public Sub SavePersonalSettingsAsDefault()
    Globals.DefaultPersonalSettings = SavePersonalSettingsToString()
    Save(MetadataFile, "SaveDefaultPersonalSettings")
  End Sub

  Public Sub SavePersonalSettingsToFile()
    SavePersonalSettingsToFile(Globals.PersonalFile)
  End Sub

  ''' <summary>
  ''' Skipped entirely when the global flag is set; otherwise the file is overwritten with the
  ''' current settings XML.
  ''' </summary>
  Public Sub SavePersonalSettingsToFile(ByVal Filename As String)
    If Globals.DoNotSavePersonalSettings Then Exit Sub

    Log.WriteToLog("Saving Personal Settings", Log.DiagnosticLevel.InfoLog)
    Dim XMLString As String = SavePersonalSettingsToString()
    Dim sw As New IO.StreamWriter(Filename)
    sw.Write(XMLString)
    sw.Close()
  End Sub

  ''' <summary>
  ''' Builds the per-user XML. A ShowWelcomeScreen flag comes first, then under GridData one
  ''' Relationship element per relationship with its filter and four column lists, and one Table
  ''' element per custom table that has grid columns. LoadPersonalSettingsFromString reads exactly
  ''' these element names, so both must change together.
  ''' </summary>
  Public Function SavePersonalSettingsToString() As String
    Dim sb As New System.Text.StringBuilder
    Dim sw As New IO.StringWriter(sb)
    Dim xw As New XmlTextWriter(sw)

    xw.WriteStartDocument()

    xw.WriteStartElement("PersonalSettings")
    xw.WriteAttributeString("ShowWelcomeScreen", CStr(Globals.ShowWelcomeScreen))

    xw.WriteStartElement("GridData")
    For Each r As Relationship In Relationships
      xw.WriteStartElement("Relationship")
      xw.WriteAttributeString("Name", r.RelationshipName)
      ' The filter is stored as an XML fragment and written raw, so it must be well-formed. The
      ' reader takes it back with ReadOuterXml from a GridFilter element.
      If Not r.GridFilter = "" Then
        xw.WriteRaw(r.GridFilter)
      End If
      For Each gc As GridColumn In r.ChildGridColumns 'Child Grid Columns
        xw.WriteStartElement("ChildColumn")
        If gc.Field IsNot Nothing Then
          ' Columns from a related entity also record the relationship name, so the reader can
          ' resolve the field through it.
          If gc.Field.IsRelatedEntityField Then
            xw.WriteAttributeString("RelatedFieldRelationship", CType(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
          End If
          xw.WriteAttributeString("Field", gc.Field.FieldAlias)
        End If
        xw.WriteAttributeString("Width", gc.Width.ToString)
        xw.WriteAttributeString("SortType", CInt(gc.SortType).ToString)
        xw.WriteAttributeString("SummaryType", gc.SummaryType)
        xw.WriteEndElement()
      Next
      For Each gc As GridColumn In r.ParentGridColumns 'Parent Grid Columns
        xw.WriteStartElement("ParentColumn")
        If gc.Field IsNot Nothing Then
          If gc.Field.IsRelatedEntityField Then
            xw.WriteAttributeString("RelatedFieldRelationship", CType(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
          End If
          xw.WriteAttributeString("Field", gc.Field.FieldAlias)
        End If
        xw.WriteAttributeString("Width", gc.Width.ToString)
        xw.WriteAttributeString("SortType", CInt(gc.SortType).ToString)
        xw.WriteAttributeString("SummaryType", gc.SummaryType)
        xw.WriteEndElement()
      Next
      For Each gc As GridColumn In r.ChildGridGroups
        xw.WriteStartElement("ChildGroup")
        If gc.Field IsNot Nothing Then
          If gc.Field.IsRelatedEntityField Then
            xw.WriteAttributeString("RelatedFieldRelationship", CType(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
          End If
          xw.WriteAttributeString("Field", gc.Field.FieldAlias)
        End If
        xw.WriteAttributeString("Width", gc.Width.ToString)
        xw.WriteAttributeString("SortType", CInt(gc.SortType).ToString)
        xw.WriteAttributeString("SummaryType", gc.SummaryType)
        xw.WriteEndElement()
      Next

      For Each gc As GridColumn In r.ParentGridGroups
        xw.WriteStartElement("ParentGroup")
        If gc.Field IsNot Nothing Then
          If gc.Field.IsRelatedEntityField Then
            xw.WriteAttributeString("RelatedFieldRelationship", CType(gc.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
          End If
          xw.WriteAttributeString("Field", gc.Field.FieldAlias)
        End If
        xw.WriteAttributeString("Width", gc.Width.ToString)
        xw.WriteAttributeString("SortType", CInt(gc.SortType).ToString)
        xw.WriteAttributeString("SummaryType", gc.SummaryType)
        xw.WriteEndElement()
      Next

      xw.WriteEndElement()
    Next
    ' Tables without grid columns are omitted, and custom-table columns never record a related
    ' relationship.
    For Each t As CustomTable In CTM.CustomTables 'CustomTables
      If Not t.GridColumns Is Nothing AndAlso t.GridColumns.Count > 0 Then
        xw.WriteStartElement("Table")
        xw.WriteAttributeString("Name", t.Name)
        If Not t.GridFilter = "" Then
          xw.WriteRaw(t.GridFilter)
        End If

        For Each gc As GridColumn In t.GridColumns
          xw.WriteStartElement("GridColumn")
          If gc.Field IsNot Nothing Then xw.WriteAttributeString("Field", gc.Field.FieldAlias)
          xw.WriteAttributeString("Width", gc.Width.ToString)
          xw.WriteAttributeString("SortType", CInt(gc.SortType).ToString)
          xw.WriteAttributeString("SummaryType", gc.SummaryType)
          xw.WriteEndElement()
        Next
        For Each gc As GridColumn In t.GridGroups
          xw.WriteStartElement("GridGroup")
          If gc.Field IsNot Nothing Then xw.WriteAttributeString("Field", gc.Field.FieldAlias)
          xw.WriteAttributeString("Width", gc.Width.ToString)
          xw.WriteAttributeString("SortType", CInt(gc.SortType).ToString)
          xw.WriteAttributeString("SummaryType", gc.SummaryType)
          xw.WriteEndElement()
        Next
        xw.WriteEndElement()
      End If
    Next
    ' Only elements are closed here; the writer is closed right after, which completes the
    ' document.
    xw.WriteEndElement() 'End GridData
    xw.WriteEndElement() 'End PersonalSettings

    xw.Flush()
    xw.Close()

    Return sb.ToString

  End Function


  ''' <summary>
  ''' A missing personal file falls back to the default stored in the metadata, so LoadMetaData must
  ''' run first for that default to be set.
  ''' </summary>
  Public Sub LoadPersonalSettingsFromFile()
    Dim XMLString As String = ""
    If IO.File.Exists(Globals.PersonalFile) Then
      Dim srr As New IO.StreamReader(Globals.PersonalFile)
      XMLString = srr.ReadToEnd
      srr.Close()
    Else
      XMLString = Globals.DefaultPersonalSettings
    End If

    LoadPersonalSettingsFromString(XMLString)
  End Sub

  ''' <summary>
  ''' Nothing or an empty string leaves all settings unchanged. Each relationship and table that
  ''' resolves has its columns rebuilt from the text. For names that do not resolve, only their
  ''' opening element is handled and the outer loop reads on through their contents.
  ''' </summary>
  Public Sub LoadPersonalSettingsFromString(ByVal XMLString As String)
    If Not (XMLString Is Nothing) AndAlso (XMLString.Length > 0) Then
      Dim xrs As New XmlReaderSettings
      Dim xr As XmlReader = XmlReader.Create(New StringReader(XMLString), xrs)

      Do
        xr.Read()
        If xr.NodeType = xmlnodetype.Element Then
          Dim xname As String = xr.LocalName
          Select Case xname
            Case "PersonalSettings"
              ' A missing or unparsable value makes the welcome screen show.
              If Not Boolean.TryParse(xr("ShowWelcomeScreen"), Globals.ShowWelcomeScreen) Then _
                Globals.ShowWelcomeScreen = True
            Case "GridData"
              Do
                xr.Read()
                If xr.NodeType = xmlnodetype.Element AndAlso xr.LocalName = "Relationship" Then
                  Dim Name As String = CStr(xr("Name"))
                  Dim r As Relationship = GetRelationship(Name)
                  If Not r Is Nothing Then
                    ' An empty element has no end tag. The inner loop waits for one, so it is
                    ' entered only for elements with content.
                    If Not xr.IsEmptyElement Then
                      Dim GoneToNextNode As Boolean = False
                      Dim gc As GridColumn
                      Dim SortType As String
                      Dim RelatedFieldRelationship As String

                      ' Existing columns and groups are cleared first, so the text replaces rather
                      ' than merges. Table columns further down are not cleared and are appended
                      ' instead.
                      r.ClearAllPersonalSettings()

                      Do
                        ' ReadOuterXml already moves the reader past the GridFilter element. The
                        ' next Read is skipped once so the following sibling is not missed.
                        If Not GoneToNextNode Then xr.Read()
                        GoneToNextNode = False
                        If xr.NodeType = XmlNodeType.Element AndAlso xr.LocalName = "ChildColumn" Then
                          gc = Nothing
                          ' Columns without a Field attribute are dropped, and a missing SortType
                          ' defaults to 0.
                          If Not xr("Field") = "" Then
                            SortType = CStr(xr("SortType"))
                            If SortType = "" Then SortType = "0"
                            RelatedFieldRelationship = CStr(xr("RelatedFieldRelationship"))
                            If String.IsNullOrEmpty(RelatedFieldRelationship) Then
                              gc = New GridColumn(r.ChildTable.GetField(CStr(xr("Field"))), CInt(xr("Width")), CInt(SortType), CStr(xr("SummaryType")))
                            Else
                              ' Only child columns are resolved through a related relationship;
                              ' parent columns and groups always look the field up directly.
                              Dim RelatedRelationship As Relationship = GetRelationship(RelatedFieldRelationship)
                              gc = New GridColumn(r.ChildTable.GetField(CStr(xr("Field")), RelatedRelationship), CInt(xr("Width")), CInt(SortType), CStr(xr("SummaryType")))
                            End If
                          End If
                          If Not gc Is Nothing Then r.AddChildGridColumn(gc)
                        ElseIf xr.NodeType = xmlnodetype.Element AndAlso xr.LocalName = "ParentColumn" Then
                          gc = Nothing
                          If Not xr("Field") = "" Then
                            SortType = CStr(xr("SortType"))
                            If SortType = "" Then SortType = "0"
                            gc = New GridColumn(r.ParentTable.GetField(CStr(xr("Field"))), CInt(xr("Width")), CInt(SortType), CStr(xr("SummaryType")))
                          End If
                          If Not gc Is Nothing Then r.AddParentGridColumn(gc)
                        ElseIf xr.NodeType = xmlnodetype.Element AndAlso xr.LocalName = "ParentGroup" Then
                          gc = Nothing
                          If Not xr("Field") = "" Then
                            SortType = CStr(xr("SortType"))
                            If SortType = "" Then SortType = "0"
                            gc = New GridColumn(r.ParentTable.GetField(CStr(xr("Field"))), CInt(xr("Width")), CInt(SortType), CStr(xr("SummaryType")))
                          End If
                          If Not gc Is Nothing Then r.ParentGridGroups.Add(gc)
                        ElseIf xr.NodeType = xmlnodetype.Element AndAlso xr.LocalName = "ChildGroup" Then
                          gc = Nothing
                          If Not xr("Field") = "" Then
                            SortType = CStr(xr("SortType"))
                            If SortType = "" Then SortType = "0"
                            gc = New GridColumn(r.ChildTable.GetField(CStr(xr("Field"))), CInt(xr("Width")), CInt(SortType), CStr(xr("SummaryType")))
                          End If
                          If Not gc Is Nothing Then r.ChildGridGroups.Add(gc)
                        ElseIf xr.NodeType = xmlnodetype.Element AndAlso xr.LocalName = "GridFilter" Then
                          r.GridFilter = xr.ReadOuterXml
                          GoneToNextNode = True
                        End If
                      Loop While Not ((xr.NodeType = XmlNodeType.EndElement AndAlso xr.LocalName = "Relationship"))
                    End If
                  End If
                ElseIf xr.NodeType = xmlnodetype.Element AndAlso xr.LocalName = "Table" Then
                  Dim Name As String = CStr(xr("Name"))
                  Dim t As CustomTable = CTM.CustomTable(Name)
                  If Not t Is Nothing Then
                    If Not xr.IsEmptyElement Then
                      Dim SortType As String
                      Dim GoneToNextNode As Boolean = False
                      Do
                        If Not GoneToNextNode Then xr.Read()
                        GoneToNextNode = False
                        If xr.NodeType = XmlNodeType.Element AndAlso xr.LocalName = "GridColumn" Then
                          Dim gc As GridColumn = Nothing
                          If Not xr("Field") = "" Then
                            SortType = CStr(xr("SortType"))
                            If SortType = "" Then SortType = "0"
                            gc = New GridColumn(t.GetField(CStr(xr("Field"))), CInt(xr("Width")), CInt(SortType), CStr(xr("SummaryType")))
                          End If
                          If Not gc Is Nothing Then t.GridColumns.Add(gc)
                        ElseIf xr.NodeType = XmlNodeType.Element AndAlso xr.LocalName = "GridGroup" Then
                          Dim gc As GridColumn = Nothing
                          If Not xr("Field") = "" Then
                            SortType = CStr(xr("SortType"))
                            If SortType = "" Then SortType = "0"
                            gc = New GridColumn(t.GetField(CStr(xr("Field"))), CInt(xr("Width")), CInt(SortType), CStr(xr("SummaryType")))
                          End If
                          If Not gc Is Nothing Then t.GridGroups.Add(gc)
                        ElseIf xr.NodeType = xmlnodetype.Element AndAlso xr.LocalName = "GridFilter" Then
                          t.GridFilter = xr.ReadOuterXml
                          GoneToNextNode = True
                        End If

                      Loop While Not (xr.NodeType = XmlNodeType.EndElement AndAlso xr.LocalName = "Table")
                    End If
                  End If
                End If
              Loop While Not (xr.NodeType = XmlNodeType.EndElement AndAlso xr.LocalName = "GridData" OrElse xr.NodeType = XmlNodeType.EndElement AndAlso xr.LocalName = "PersonalSettings")
          End Select
        End If
      Loop While Not ((xr.NodeType = XmlNodeType.None AndAlso xr.LocalName = ""))
    End If
  End Sub
#End Region

#Region "Activation"
#Region "Activation Object Stuff"
  ''' <summary>
  ''' Loads the activation assembly from the program folder by reflection and creates its main type
  ''' with a fixed product string. It then sets the activation file name and registers two edition
  ''' codes. Returns Nothing, with a log entry, when any of this fails.
  ''' </summary>
  Private Function CreateActivationObject() As Object
    Try
      Dim t As System.Type = System.Reflection.Assembly.LoadFrom(Globals.ProgramFilesFolder & "\WelvoVia.Activation.dll").GetType("WelvoVia.Activation.PrimaryActivation")
      Dim afp As System.Reflection.PropertyInfo = t.GetProperty("ActivationFilename")
      Dim m As System.Reflection.MethodInfo = t.GetMethod("AddCode")
      Dim o As Object = Activator.CreateInstance(t, New Object() {"WelvoVia Designer"})
      afp.SetValue(o, "TLDNAReg", Nothing)
      m.Invoke(o, New Object() {"k"c, "Standard"})
      m.Invoke(o, New Object() {"m"c, "Express"})
      Return o
    Catch ex As Exception
      Log.WriteToLog("Unable to load activation DLL.", Log.DiagnosticLevel.ErrorLog)
    End Try

    Return Nothing
  End Function

  ''' <summary>
  ''' Copies the current user's business contact details into the activation assembly's contact
  ''' type. Company is read by display name and the rest by database column name.
  ''' </summary>
  Private Function CreateActivationContactInfo() As Object
    Dim t As System.Type = System.Reflection.Assembly.LoadFrom(Globals.ProgramFilesFolder & "\WelvoVia.Activation.dll").GetType("WelvoVia.Activation.ContactInfo")
    Dim fi_Company As System.Reflection.FieldInfo = t.GetField("Company")
    Dim fi_Name As System.Reflection.FieldInfo = t.GetField("Name")
    Dim fi_Address1 As System.Reflection.FieldInfo = t.GetField("Address1")
    Dim fi_Address2 As System.Reflection.FieldInfo = t.GetField("Address2")
    Dim fi_City As System.Reflection.FieldInfo = t.GetField("City")
    Dim fi_State As System.Reflection.FieldInfo = t.GetField("State")
    Dim fi_Zip As System.Reflection.FieldInfo = t.GetField("Zip")
    Dim fi_Phone As System.Reflection.FieldInfo = t.GetField("Phone")
    Dim fi_Email As System.Reflection.FieldInfo = t.GetField("Email")


    Dim c As Act.Framework.Contacts.Contact = ActFwk.CurrentUser.Contact

    Dim o As Object = Activator.CreateInstance(t)
    fi_Company.SetValue(o, c.ContactFields("Company", Act.Framework.MutableEntities.FieldNameType.Display))
    fi_Name.SetValue(o, c.FullName)
    fi_Address1.SetValue(o, c.ContactFields("TBL_CONTACT.BUSINESS_LINE1", Act.Framework.MutableEntities.FieldNameType.Database))
    fi_Address2.SetValue(o, c.ContactFields("TBL_CONTACT.BUSINESS_LINE2", Act.Framework.MutableEntities.FieldNameType.Database))
    fi_City.SetValue(o, c.ContactFields("TBL_CONTACT.BUSINESS_CITY", Act.Framework.MutableEntities.FieldNameType.Database))
    fi_State.SetValue(o, c.ContactFields("TBL_CONTACT.BUSINESS_STATE", Act.Framework.MutableEntities.FieldNameType.Database))
    fi_Zip.SetValue(o, c.ContactFields("TBL_CONTACT.BUSINESS_POSTALCODE", Act.Framework.MutableEntities.FieldNameType.Database))
    fi_Phone.SetValue(o, c.ContactFields("TBL_CONTACT.BUSINESS_PHONE", Act.Framework.MutableEntities.FieldNameType.Database))
    fi_Email.SetValue(o, c.ContactFields("TBL_CONTACT.BUSINESS_EMAIL", Act.Framework.MutableEntities.FieldNameType.Database))

    Return o
  End Function
#End Region

  Private _SerialNumber As String
  Private _Edition As String

  Public ReadOnly Property SerialNumber As String
    Get
      Return _SerialNumber
    End Get
  End Property

  Public ReadOnly Property Edition As String
    Get
      Return _Edition
    End Get
  End Property

  ''' <summary>
  ''' Without a UI, the edition is set to Standard with a fixed serial and activation succeeds. With
  ''' a UI, the bypass check runs first, and full verification runs only when it answers "None". A
  ''' final "None" means not activated; any other answer becomes the edition. If the activation
  ''' object cannot be created, the result is False.
  ''' </summary>
  Public Function Activate() As Boolean
    If Not ActUI Is Nothing Then
      Dim msg As String = "None"
      Dim o As Object = CreateActivationObject()
      If Not o Is Nothing Then
        ' The activation object is used late-bound through Object, so these member names are only
        ' checked at run time.
        msg = CStr(o.CheckActivationBypass("Standard"))
        If msg = "None" Then msg = CStr(o.VerifyActivation(True, True, "Standard", "tldna.dat", CreateActivationContactInfo()))

        If msg = "None" Then Return False
        _SerialNumber = CStr(o.GetSerialNumber())
        _Edition = msg
        Return True
      End If
    Else
      _SerialNumber = "NonUI"
      _Edition = "Standard"
      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Let other code in the assembly set the licence values directly, without running Activate.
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
      Return ActFwk.CurrentUser.Role.Name = "Browse"
    End Get
  End Property

  Public ReadOnly Property UserCanDelete() As Boolean
    Get
      ' Without the framework, deletion is reported as not allowed.
      If Not ActFwk Is Nothing Then Return ActFwk.CurrentUser.AllowDelete
      Return False
    End Get
  End Property

  ''' <summary>
  ''' True only when the role ID's string equals this fixed value. Guid.ToString gives the
  ''' lower-case hyphenated form used here.
  ''' </summary>
  Public ReadOnly Property IsUserAdministrator() As Boolean
    Get
      If ActFwk.CurrentUser.Role.RoleID.ToString = "dcd9ff3a-117b-4585-932d-03cd56ef10de" Then Return True
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Makes the same comparison as IsUserAdministrator against a different fixed role ID.
  ''' </summary>
  Public ReadOnly Property IsUserManager() As Boolean
    Get
      If ActFwk.CurrentUser.Role.RoleID.ToString = "bb4bfa48-a9dd-423b-8e8c-21675e7f5d53" Then Return True
      Return False
    End Get
  End Property

  Public ReadOnly Property IsRemoteDatabase() As Boolean
    Get
      Return ActFwk.SynchronizationManager.IsSubscriberDB
    End Get
  End Property

  ''' <summary>
  ''' Two edition strings count as full. Edition is set by Activate or SetEdition; an unset edition
  ''' matches none of the edition checks.
  ''' </summary>
  Public Function IsFullEdition() As Boolean
    If Edition = "Standard" OrElse Edition = "WelvoVia Results" Then
      Return True
    End If
    Return False
  End Function

  Public Function IsExpressEdition() As Boolean
    If Edition = "Express" Then
      Return True
    End If
    Return False
  End Function

  Public Function IsLiteEdition() As Boolean
    Return (Edition = "Lite")
  End Function

#End Region

#Region "Activation Status"
  ''' <summary>
  ''' A trial counts as activated; otherwise a non-empty serial with a full edition is needed.
  ''' Example: the non-UI path sets serial NonUI and edition Standard, which is not a trial but
  ''' passes the second test.
  ''' </summary>
  Public Function IsActivated() As Boolean
    If IsTrial() OrElse (Not String.IsNullOrEmpty(SerialNumber) AndAlso IsFullEdition()) Then
      Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' A Standard edition with no serial, or with the serial "None", is a trial; a Nothing serial
  ''' compares equal to "" here.
  ''' </summary>
  Public Function IsTrial() As Boolean
    If SerialNumber = "" OrElse SerialNumber = "None" Then
      If Edition = "Standard" Then Return True
    End If

    Return False
  End Function
#End Region

#Region "Features"
  ''' <summary>
  ''' Features are bit flags, and every bit of the requested value must be in the edition's set.
  ''' Example: for a feature value of 12 and a set holding only 4, 4 And 12 is 4, not 12, so the
  ''' feature is missing. An edition outside the three groups has no features.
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
    Else
      Return False
    End If
    Return False
  End Function
#End Region

#Region "User Permissions"
  ''' <summary>
  ''' Used as bit flags by SetPermissionsFlags and CanIUserPermission, so each member needs its own
  ''' bit.
  ''' </summary>
  Public Enum UserPermissionsList
    ReplaceFieldValues = 1
  End Enum

  ''' <summary>
  ''' Reads a text field on the current user's contact record. Without the Contact table, without
  ''' the field, or with a Nothing value, the permission is granted. With a value, the permission is
  ''' added unless the text contains NoReplaceFieldValue, in which case UserPermissions keeps
  ''' whatever it held before.
  ''' </summary>
  Public Sub SetPermissionsFlags()
    Dim Permissions As String

    If Not ATM(EntityTypes.Contact) Is Nothing Then
      Dim ep As Field = ATM(EntityTypes.Contact).GetField("DesignerUserPermissions")

      If Not ep Is Nothing Then
        Permissions = CStr(ep.GetValue(ActFwk.CurrentUser.Contact))
        If Permissions Is Nothing Then
          UserPermissions = UserPermissionsList.ReplaceFieldValues
        Else
          If Not Permissions.Contains("NoReplaceFieldValue") Then UserPermissions = UserPermissions Or UserPermissionsList.ReplaceFieldValues
        End If
      Else
        UserPermissions = UserPermissionsList.ReplaceFieldValues
      End If
    Else
      UserPermissions = UserPermissionsList.ReplaceFieldValues
    End If

  End Sub

  ''' <summary>
  ''' True only when every bit of the requested permission is set.
  ''' </summary>
  Public Function CanIUserPermission(ByVal Permission As UserPermissionsList) As Boolean
    If (UserPermissions And Permission) = Permission Then Return True
    Return False
  End Function

#End Region

#Region "Custom Options"
  ''' <summary>
  ''' True when the current serial number appears in the list stored under the given key; unknown
  ''' keys return False.
  ''' </summary>
  Public Function CheckCustomOption(ByVal Company As String) As Boolean
    Dim sn As Hashtable = StoredSN
    If sn.ContainsKey(Company) Then
      If CType(sn(Company), ArrayList).Contains(SerialNumber) Then
        Return True
      End If
    End If

    Return False

  End Function

  ''' <summary>
  ''' Rebuilt on every read, decrypting the stored values each time. Each key maps to an ArrayList
  ''' of serial numbers.
  ''' </summary>
  Private ReadOnly Property StoredSN() As Hashtable
    Get
      Dim sn As New Hashtable

      Dim WelvoViaSN As New ArrayList
      WelvoViaSN.Add(Encryption.Decrypt("ZIJKdglI3PSichsx4+wJ2A==", "SERIAL_KEY_PLACEHOLDER"))
      sn.Add("WelvoVia", WelvoViaSN)

      Dim LiquorSN As New ArrayList
      LiquorSN.Add(Encryption.Decrypt("c1qr5plpJpuuONmCGt1zDw==", "SERIAL_KEY_PLACEHOLDER"))
      sn.Add("Liquor License", LiquorSN)

      Dim RiderSN As New ArrayList
      RiderSN.Add("SERIAL_NUMBER_PLACEHOLDER")
      sn.Add("Rider Group", RiderSN)

      Return sn
    End Get
  End Property
#End Region

#Region "Designer User and Contact"
  ''' <summary>
  ''' Looks up the user with a fixed logon name and caches it. While no such user exists, the lookup
  ''' repeats on each read and Nothing is returned.
  ''' </summary>
  Public ReadOnly Property DesignerUser As Act.Framework.Users.User
    Get
      If Me._DesignerUser Is Nothing Then
        If Not Me.GetUser("designer x do not delete") Is Nothing Then
          Me._DesignerUser = Me.GetUser("designer x do not delete")
        End If
      End If
      Return _DesignerUser
    End Get
  End Property

  ''' <summary>
  ''' The contact of the designer user, cached after the first read that finds one.
  ''' </summary>
  Public ReadOnly Property DesignerContact As Act.Framework.Contacts.Contact
    Get
      If Me._DesignerUserContact Is Nothing Then
        If Not Me.DesignerUser Is Nothing Then
          Me._DesignerUserContact = Me.DesignerUser.Contact
        End If
      End If
      Return _DesignerUserContact
    End Get
  End Property

  ''' <summary>
  ''' Scans all users in order, comparing logon names exactly; the first match wins.
  ''' </summary>
  Private Function GetUser(ByVal UserName As String) As Act.Framework.Users.User
    For Each u As Act.Framework.Users.User In ActFwk.Users.Users
      If u.UserLogOn = UserName Then
        Return u
      End If
    Next
    Return Nothing
  End Function
#End Region

#Region "EntityTypes"
  ''' <summary>
  ''' The numeric values are written to and read from the MainEntity EntityType attribute of
  ''' metadata files, so they must not change.
  ''' </summary>
  Public Enum EntityTypes
    Activity = 0
    Company = 1
    Contact = 2
    CustomEntity = 3
    Group = 4
    History = 5
    Note = 6
    Opportunity = 7
  End Enum
#End Region

#Region "Field Data Types"
  Public Enum FieldDataTypes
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

  ''' <summary>The column types that field controls check values by, as the field types they are.</summary>
  Public Enum ACTFieldType
    ''' <summary>
    ''' Several names share one value: Int, Int16 and Int64 all equal Number (7), so converting a
    ''' value back to a name cannot tell them apart.
    ''' </summary>
    [String] = FieldDataTypes.Character
    Int = FieldDataTypes.Number
    Int16 = FieldDataTypes.Number
    Int64 = FieldDataTypes.Number
    Money = FieldDataTypes.Currency
    [Date] = FieldDataTypes.Date
    DateTime = FieldDataTypes.DateTime
    NullTerminatedDate = FieldDataTypes.AnnualEvent
    ''' <summary>
    ''' FileAs and Any are negative, so they cannot collide with any FieldDataTypes value.
    ''' </summary>
    FileAs = -1
    Any = -2
  End Enum

  ''' <summary>
  ''' Bit flags from 1 to 16384, one per permission, combined with Or.
  ''' </summary>
  Public Enum EntityPermissions
    Full = 1
    ViewEntity = 2
    CreateTable = 4
    CreateField = 8
    CreateScreen = 16
    CreateRelationship = 32
    EditTable = 64
    EditField = 128
    EditScreen = 256
    EditRelationship = 512
    DeleteTable = 1024
    DeleteField = 2048
    DeleteScreen = 4096
    DeleteRelationship = 8192
    EditScript = 16384

    ' The names of a locked table's permissions.
    ModifyField = EditField
    ''' <summary>
    ''' The aliases reuse existing bits, so testing ModifyTable is the same as testing EditTable.
    ''' The two new members continue the powers of two at 32768 and 65536.
    ''' </summary>
    ModifyTable = EditTable
    Data_FieldsAdd = CreateField
    Data_FieldsDelete = DeleteField
    Data_FieldsModify = EditField
    Data_FieldsDefine = 32768
    Data_NavBar = 65536
  End Enum
#End Region

End Class
