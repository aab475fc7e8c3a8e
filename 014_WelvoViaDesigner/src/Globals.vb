Imports System.Windows.Forms
Imports Act.Framework
Imports Act.Shared
Imports Microsoft.Office.Interop

''' <summary>
''' Holds the designer's process-wide shared state. Initialize stores the plugin and metadata
''' manager, derives the log, personal-settings, metadata, backup, template and scripts paths, and
''' creates the per-user application-data folders. ACTApp, CTM, LayoutManager and
''' SavePersonalSettings forward to the stored metadata manager, and SetPermissionsFlags and
''' CheckCustomOption consult it, so Initialize must run before them. The other helpers keep no
''' shared state: Office detection through the registry, an Outlook draft builder, object
''' serialization to XML or Base64 text, and a recursive control-tree dump to the shared writer sw.
''' A background updating form and two static events let forms coordinate while the entity manager
''' is open.
''' </summary>
Public Class Globals

#Region " Enumerations "


    Public Enum MSApplications
        Word
        Access
        Excel
        Outlook
    End Enum

    Public Enum FieldDescriptorTypes
        Contact
        Company
        Group
    End Enum

    ''' <summary>
    ''' The values are distinct powers of two, so sets combine without overlap; Initialize builds
    ''' the full set from five of them, leaving Unused out, which gives 1+4+8+16+32 = 61.
    ''' </summary>
    <Flags()> Public Enum Features
        Scripting = 1
        Unused = 2
        ListViews = 4
        MergeToWord = 8
        MoreThanOneTable = 16
        Importing = 32
    End Enum

    ''' <summary>
    ''' Only one permission bit exists, and SetPermissionsFlags either adds it or leaves
    ''' UserPermissions as it was.
    ''' </summary>
    <Flags()> Public Enum UserPermissionsList
        ReplaceFieldValues = 1
    End Enum

    ' The ACT! entity types as the dashboard's ACT! panels (001) name them.
    Public Enum EntityTypes
        ''' <summary>
        ''' Each member takes its numeric value from the metadata manager's own entity-type
        ''' enumeration, so casting between the two enumerations keeps the same number.
        ''' </summary>
        ACTEntityActivity = MetaDataManager.EntityTypes.Activity
        ACTEntityCompany = MetaDataManager.EntityTypes.Company
        ACTEntityContact = MetaDataManager.EntityTypes.Contact
        ACTEntityGroup = MetaDataManager.EntityTypes.Group
        ACTEntityOpportunity = MetaDataManager.EntityTypes.Opportunity
    End Enum

#End Region

#Region " Working Variables "

    ''' <summary>
    ''' Assigned only in Initialize. Until then CTM, LayoutManager and SavePersonalSettings have
    ''' nothing to dereference, while ACTApp returns Nothing through its null-conditional.
    ''' </summary>
    Private Shared _MetadataManager As MetaDataManager
    Public Shared ReadOnly Property Version() As String
        Get
            ' Read from the assembly that defines Globals and formatted as four dot-separated
            ' parts, for example 1.2.0.0.
            Return System.Reflection.Assembly.GetAssembly(GetType(Globals)).GetName.Version.ToString
        End Get
    End Property

    Public Shared ACTPlugin As ACTPlugin

    Public Shared ReadOnly Property MetadataManager() As MetaDataManager
        Get
            ' In VB, assigning to the property's own name inside Get sets the value that Get
            ' returns.
            MetadataManager = _MetadataManager
        End Get
    End Property

    ' The members the web pages (004/006) and the ACT! panels (001) reach through Globals, joined to the
    ' metadata manager's (Nothing before the Designer's logon).
    Public Shared ReadOnly Property ACTApp() As Act.Framework.ActFramework
        Get
            Return _MetadataManager?.ActFwk
        End Get
    End Property
    ''' <summary>
    ''' Unlike ACTApp there is no null check here, so this requires Initialize to have run.
    ''' </summary>
    Public Shared ReadOnly Property CTM() As CustomTableManager
        Get
            Return _MetadataManager.CTM
        End Get
    End Property
    Public Shared ReadOnly Property LayoutManager() As Layout.LayoutManager
        Get
            Return _MetadataManager.LayoutManager
        End Get
    End Property
    Public Shared Sub SavePersonalSettings()
        _MetadataManager.SavePersonalSettingsToFile()
    End Sub

    Public Shared Sub Initialize(ByVal Plugin As ACTPlugin, ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager

        ' The log file is named per database. For example, a database called Sales logs to
        ' Sales-Log.txt in the designer folder.
        LogFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\" & MetadataManager.ACTFWK.CurrentDatabase & "-Log.txt"

        Log.Init()
        Log.WriteToLog("Loading primary variables", Log.DiagnosticLevel.INFOLog)

        ACTPlugin = Plugin

        FullFeatureSet = Features.Scripting + Features.ListViews + Features.MergeToWord + Features.MoreThanOneTable + Features.Importing
        ' The Express and Lite sets both allow list views only.
        ExpressFeatureSet = Features.ListViews
        LiteFeatureSet = Features.ListViews

        'Make sure the application Data path exists
        If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\") Then
            Log.WriteToLog("Creating environment folder: " & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\", Log.DiagnosticLevel.INFOLog)
            System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\")
        End If
        ' Each folder level is checked and created on its own, parent before child, and each
        ' creation is logged.
        If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer") Then
            System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer")
            Log.WriteToLog("Creating environment folder: " & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer", Log.DiagnosticLevel.INFOLog)
        End If
        If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\Scripts") Then
            System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\Scripts")
            Log.WriteToLog("Creating environment folder: " & Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\Scripts", Log.DiagnosticLevel.INFOLog)
        End If

        'File for personal settings.
        If PersonalFile = "" Then
            ' The path is derived only while PersonalFile is still empty, so a value set earlier
            ' survives repeated Initialize calls. The shared per-database file is preferred, and a
            ' per-user name is used only when that file does not exist.
            PersonalFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\" & MetadataManager.ACTFWK.CurrentDatabase & "-Personal.xml"
            If Not System.IO.File.Exists(PersonalFile) Then
                ' Spaces in the logon become underscores. For example, user "Sales Rep" on
                ' database Sales gives Sales-Sales_Rep-Personal.xml.
                PersonalFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\" & MetadataManager.ACTFWK.CurrentDatabase & "-" & MetadataManager.ACTFWK.CurrentUser.UserLogOn.Replace(" ", "_") & "-Personal.xml"
            End If
        End If

        'File for entity maps.
        MetadataFile = MetadataManager.ACTFWK.SupplementalFileManager.Workgroup.Path & "\Layouts\Metadata.draravan.xml"
        'File for backup entity maps.
        BackupFile = MetadataManager.ACTFWK.SupplementalFileManager.Workgroup.Path & "\Reports\DoNotDelete-Designer.draravan.xml.env"
        ' Templates sit beside the installed assembly, while scripts live under the user's
        ' application data in the folder created above.
        ProgramFilesFolder = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetAssembly(GetType(Globals)).Location)
        TemplateFolder = ProgramFilesFolder & "\Templates"
        ScriptsFolder = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\Scripts"

    End Sub

    Public Shared LogFile As String              'File path for the log.txt
    Public Shared PersonalFile As String         'File path for the personal-settings.xml
    Public Shared MetadataFile As String         'File path for the entity maps
    Public Shared BackupFile As String           'File path for the backup entity maps
    Public Shared ProgramFilesFolder As String   'File path for the program files installed folder
    Public Shared TemplateFolder As String       'File path for the data template folder
    Public Shared ScriptsFolder As String        'File path for text scripts
    Public Shared ShowNavBarGroups As Boolean = True
    Public Shared AllowSolutionPlace As Boolean = True

    Public Shared FullFeatureSet As Features
    Public Shared ExpressFeatureSet As Features
    Public Shared LiteFeatureSet As Features

    'Permissions...
    Public Shared UserPermissions As UserPermissionsList

    Public Shared temp2 As Object
    Public Shared DoNotSavePersonalSettings As Boolean = False
    Public Shared LookupList As New List(Of Act.Framework.CustomEntities.CustomSubEntity)

#End Region

    ''' <summary>
    ''' This matches the relative folder that Initialize builds its per-user paths under, inside
    ''' application data.
    ''' </summary>
    Public Const UserSettingsFolder As String = "WelvoVia Results\WelvoVia Designer"  'Folder for the personal settings xml file
    Public Shared DefaultPersonalSettings As String

    Public Shared Sub StartHook()
    End Sub
    Public Shared Sub StopHook()
    End Sub

#Region " Updating Form "
    Public Shared _ShowUpdatingForm As Boolean = False
    ''' <summary>
    ''' Setting True starts a new thread that shows the form; setting False only clears the flag,
    ''' and that thread's polling loop closes the form within about 100 ms. DisplayText is used only
    ''' when True is set. Each True assignment starts another thread, even if one is already showing
    ''' the form.
    ''' </summary>
    Public Shared Property ShowUpdatingForm(Optional ByVal DisplayText As String = "") As Boolean
        Get
            Return _ShowUpdatingForm
        End Get
        Set(ByVal value As Boolean)
            _ShowUpdatingForm = value
            If value Then
                '' Start worker thread to show updating form
                Dim t As System.Threading.Thread = New System.Threading.Thread(AddressOf tShowUpdatingForm)
                t.Start(DisplayText)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Runs on the worker thread, so the form is created and pumped there, and DoEvents keeps it
    ''' responsive between 100 ms sleeps. Because the loop tests at the bottom, the form stays up
    ''' for at least one cycle even if the flag was already cleared.
    ''' </summary>
    Private Shared Sub tShowUpdatingForm(ByVal DisplayText As String)
        Dim Updating As New Updating

        Updating.DisplayText = DisplayText
        Updating.TopMost = True
        Updating.Show()

        Do
            System.Threading.Thread.Sleep(100)
            Application.DoEvents()
        Loop While ShowUpdatingForm = True
        Updating.Close()
    End Sub
    ''' <summary>
    ''' Blocks modally until the user dismisses the notice.
    ''' </summary>
    Public Shared Sub FeatureNotAvailable()
        Dim fnafrm As TaldaTroLiteFeatureNotAvailable = New TaldaTroLiteFeatureNotAvailable
        fnafrm.ShowDialog()
    End Sub
#End Region


#Region " Events "
    '' Used to refresh controls when Entity Manager is closed
    Public Shared Event EntityManagerClosed(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Raises the event with the caller's sender and arguments. With no subscribers, RaiseEvent
    ''' does nothing.
    ''' </summary>
    Public Shared Sub OnEntityManagerClosed(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent EntityManagerClosed(sender, e)
    End Sub
    '' Used to disable controls while Entity Manager is open
    Public Shared Event EntityManagerOpening(ByVal sender As Object, ByVal e As System.EventArgs)
    ''' <summary>
    ''' Lets subscribers disable their controls before the entity manager opens, and pairs with
    ''' OnEntityManagerClosed for re-enabling.
    ''' </summary>
    Public Shared Sub OnEntityManagerOpening(ByVal sender As Object, ByVal e As EventArgs)
        RaiseEvent EntityManagerOpening(sender, e)
    End Sub
#End Region


#Region " Welcome screen "
    Private Shared _ShowWelcomeScreen As Boolean = True
    Public Shared Property ShowWelcomeScreen() As Boolean
        Get
            Return _ShowWelcomeScreen
        End Get
        Set(ByVal Value As Boolean)
            _ShowWelcomeScreen = Value
        End Set
    End Property
#End Region

#Region " Microsoft Office "
    '''<summary>
    ''' Returns 'True' if the selected Microsoft Application is on the Users Computer
    ''' </summary>
    Public Shared Function OfficeIsInstalled(ByVal App As MSApplications) As Boolean
        ' Detection only checks that the ProgID key exists under HKEY_CLASSES_ROOT and never
        ' starts the application. A missing key returns False, and a SecurityException is logged
        ' and also returns False. Other exceptions propagate to the caller.
        Try
            Dim MSAppString As String = ""
            Select Case App
                Case MSApplications.Access
                    MSAppString = "Access.Application"
                Case MSApplications.Excel
                    MSAppString = "Excel.Application"
                Case MSApplications.Word
                    MSAppString = "Word.Application"
                Case MSApplications.Outlook
                    MSAppString = "Outlook.Application"
            End Select

            Dim ClassesRootKey As Microsoft.Win32.RegistryKey
            ClassesRootKey = Microsoft.Win32.Registry.ClassesRoot

            Dim CLSIDkey As Microsoft.Win32.RegistryKey
            CLSIDkey = ClassesRootKey.OpenSubKey(MSAppString)

            If CLSIDkey Is Nothing Then
                Return False
            End If
            ' The key is closed at once because only its existence matters.
            CLSIDkey.Close()

            Return True
        Catch eRegistry As System.Security.SecurityException
            Log.WriteToLog("Could not access the ClassesRoot registry key for " & App.ToString, eRegistry, Log.DiagnosticLevel.ERRORLog)
            Return False
        End Try

    End Function


    '''<summary>
    '''Sends an email through outlook
    '''</summary>
    Public Shared Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String, ByVal TimesRun As Integer) As Boolean
        ' The shorter overloads default to a plain-text body and no attachments, and all of them
        ' pass through to the six-argument version.
        Return SendEmailViaOutlook(ToEmail, Subject, Message, TimesRun, Outlook.OlBodyFormat.olFormatPlain, New String() {})
    End Function

    Public Shared Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String, ByVal TimesRun As Integer, ByVal Attachments As String()) As Boolean
        Return SendEmailViaOutlook(ToEmail, Subject, Message, TimesRun, Outlook.OlBodyFormat.olFormatPlain, Attachments)
    End Function
    Public Shared Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String, ByVal TimesRun As Integer, ByVal oBodyFormat As Outlook.OlBodyFormat, ByVal Attachments As String()) As Boolean
        Dim OutlookIsInstalled As Boolean

        ' Outlook's presence is checked first. Without it the user gets a message box and False is
        ' returned, with no COM object created.
        OutlookIsInstalled = OfficeIsInstalled(MSApplications.Outlook)

        If OutlookIsInstalled Then
            Try
                Dim objOutlook As New Outlook.Application
                Dim objOutlookMsg As Outlook.MailItem

                ' Any failure while building the draft is logged and returns False. True means the
                ' draft window was displayed for the user, not that the mail was sent.
                objOutlookMsg = objOutlook.CreateItem(Outlook.OlItemType.olMailItem)

                objOutlookMsg.BodyFormat = oBodyFormat
                objOutlookMsg.To = ToEmail
                objOutlookMsg.Subject = Subject
                objOutlookMsg.Body = Message

                For Each sAttachment As String In Attachments
                    ' Blank entries are skipped, so {"a.pdf", ""} attaches one file.
                    If sAttachment <> "" Then
                        objOutlookMsg.Attachments.Add(sAttachment)
                    End If
                Next

                'Display the message for the user to send.
                objOutlookMsg.Display()
            Catch ex As System.Runtime.InteropServices.COMException
                Log.WriteToLog("Could not create Outlook email.", ex, Log.DiagnosticLevel.ERRORLog)
                Return False
            Catch ex As Exception
                Log.WriteToLog("Could not create Outlook email.", ex, Log.DiagnosticLevel.ERRORLog)
                Return False
            End Try
            Return True
        Else
            MsgBox("Microsoft Office is not installed.", MsgBoxStyle.OkOnly)
            Return False
        End If
    End Function

#End Region

    ''' <summary>
    ''' Returns early, leaving UserPermissions unchanged, if no contact table is available. A
    ''' missing DesignerUserPermissions field, or a Nothing value for the current user's contact,
    ''' grants ReplaceFieldValues. Otherwise the bit is added only when the text lacks
    ''' "NoReplaceFieldValue", and a bit already set is never removed here.
    ''' </summary>
    Public Shared Sub SetPermissionsFlags()
        'Get permissions list from ACT DB...
        Dim WelvoViaPermissionsField As Field = Nothing

        If ACTPlugin.MetadataManager.ATM(MetaDataManager.EntityTypes.contact) Is Nothing Then Exit Sub
        WelvoViaPermissionsField = ACTPlugin.MetadataManager.ATM(MetaDataManager.EntityTypes.contact).GetField("DesignerUserPermissions")

        If WelvoViaPermissionsField Is Nothing Then
            UserPermissions = UserPermissionsList.ReplaceFieldValues
        Else
            Dim PermissionsString As String = CType(WelvoViaPermissionsField.GetValue(MetadataManager.Actfwk.CurrentUser.Contact), String)
            If PermissionsString Is Nothing Then
                'Permissions not explicitly set, all settings are therefore allowed...
                Globals.UserPermissions = UserPermissionsList.ReplaceFieldValues

            Else
                If PermissionsString.Contains("NoReplaceFieldValue") = False Then
                    Globals.UserPermissions = Globals.UserPermissions Or UserPermissionsList.ReplaceFieldValues
                End If
            End If
        End If
    End Sub

#Region "Custom Options"
    ''' <summary>
    ''' Looks the company up in a freshly built table. It returns True only when that company's list
    ''' holds the metadata manager's serial number, so an unknown company gives False.
    ''' </summary>
    Public Shared Function CheckCustomOption(ByVal Company As String) As Boolean
        Dim tStoredSN As Hashtable = StoredSN
        If tStoredSn.Containskey(Company) AndAlso CType(tStoredSN(Company), ArrayList).Contains(MetadataManager.SerialNumber) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Rebuilt and decrypted again on every read, with each company mapped to a one-item list.
    ''' </summary>
    Private Shared ReadOnly Property StoredSN() As Hashtable
        Get
            Dim ExpectedSerialNumbers As New Hashtable
            Dim list As New ArrayList
            list.Add(Encryption.Decrypt("ZIJKdglI3PSichsx4+wJ2A==", "ENCRYPTION_KEY_PLACEHOLDER"))
            ExpectedSerialNumbers.Add("WelvoVia", list)
            Dim list2 As New ArrayList
            list2.Add(Encryption.Decrypt("c1qr5plpJpuuONmCGt1zDw==", "ENCRYPTION_KEY_PLACEHOLDER"))
            ExpectedSerialNumbers.Add("Liquor License", list2)
            Dim list3 As New ArrayList
            list3.Add("SERIAL_NUMBER_PLACEHOLDER")
            ExpectedSerialNumbers.Add("Rider Group", list3)
            Return ExpectedSerialNumbers
        End Get
    End Property
#End Region

#Region " Serialization "
    ''' <summary>
    ''' Deserialize an object
    ''' </summary>
    ''' <param name="data">string containing the serialized object</param>
    ''' <summary>Reads an object of the given type written by the XmlSerializer.</summary>
    Public Shared Function DeserializeObjectFromXML(ByVal data As String, ByVal Type As System.Type) As Object
        ' Null or empty input returns Nothing. Otherwise malformed XML throws out of Deserialize,
        ' since the call is not wrapped.
        If String.IsNullOrEmpty(data) Then Return Nothing
        Return New System.Xml.Serialization.XmlSerializer(Type).Deserialize(New System.IO.StringReader(data))
    End Function

    ''' <summary>
    ''' Reverses SerializeObject by decoding the Base64 text into a stream and reading it with
    ''' BinaryFormatter. Nothing or empty input returns Nothing before decoding, but invalid Base64
    ''' throws from Convert.FromBase64String, outside the Try.
    ''' </summary>
    Public Shared Function DeserializeObject(ByVal data As String) As Object
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        If data = "" Then Return Nothing
        Dim ms As New System.IO.MemoryStream(Convert.FromBase64String(data))
        Try
            If data <> "" Then
                Return formatter.Deserialize(ms)
            End If
        Finally
            If Not (ms Is Nothing) Then ms.Close()
        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Serialize an object to the property
    ''' </summary>
    Public Shared Function SerializeObject(ByVal obj As Object) As String
        ' Any serialization failure, such as an unserializable type, returns String.Empty instead
        ' of throwing, and DeserializeObject turns that back into Nothing.
        Dim formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter()
        Dim ms As New System.IO.MemoryStream()
        Try
            formatter.Serialize(ms, obj)
            Return Convert.ToBase64String(ms.ToArray())
        Catch
            Return String.Empty
        Finally
            ms.Close()
        End Try
    End Function

#End Region

#Region " Outputs "
    ''' <summary>
    ''' The caller must open this writer before calling OutputControlList, because the method
    ''' neither opens nor closes it.
    ''' </summary>
    Public Shared sw As System.IO.StreamWriter
    ''' <summary>
    ''' Writes one line per control, depth-first, indenting four spaces per level. For example, a
    ''' Panel pnl holding Button btn at Tab 0 writes "Panel - pnl" and then "    Button - btn".
    ''' </summary>
    Public Shared Sub OutputControlList(ByVal c As Control, ByVal Tab As Integer)
        sw.WriteLine("".PadLeft(Tab * 4, " "c) & c.GetType.Name & " - " & c.Name)
        If c.Controls.Count > 0 Then
            For Each i As Control In c.Controls
                OutputControlList(i, Tab + 1)
            Next
        End If
    End Sub

#End Region

End Class
