Imports Microsoft.Win32
Imports System.IO
Imports dotnetCHARTING.WinForms
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Shared, process-wide state and helpers: the edition ladder built on the stored edition string,
''' lazily created plugin and colour data, install and data folder lookup, relative date parsing,
''' Base64 object serialization and Outlook mail drafts.
''' </summary>
Public Class Globals
    ''' <summary>
    ''' Holds the table given to Init; it stays Nothing until Init or the Args getter sets it.
    ''' </summary>
    Private Shared _args As Hashtable
    ''' <summary>
    ''' Set only through SetSerialNumber; CheckCustomOption compares it against the decrypted lists.
    ''' </summary>
    Private Shared _SerialNumber As String

    Private Shared _ErrorName As String
    Private Shared _ErrorEmail As String
    Private Shared _DashSavesPath As String
    Private Shared _PluginController As PluginController

''' <summary>
''' Built on the first ColorScheme read and reused after that; an empty array counts as unbuilt.
''' </summary>
Private Shared _ColorScheme() As Color
''' <summary>
''' Creates the controller and loads its panel types on first use, so callers get a loaded
''' controller whether or not Init ran first.
''' </summary>
Public Shared ReadOnly Property PluginController() As PluginController
Get
If _PluginController Is Nothing Then
	_PluginController = New PluginController
	_PluginController.LoadPanelTypes()
End If
Return _PluginController
End Get
End Property

Public Shared ReadOnly Property SerialNumber() As String
Get
Return _SerialNumber
End Get
End Property
Friend Shared Sub SetSerialNumber(ByVal Value As String)
_SerialNumber = Value
End Sub
Friend Shared Sub SetEdition(ByVal Value As String)
_Edition = Value
End Sub
''' <summary>
''' Every Is...Edition property compares this string, so it must be set through SetEdition before
''' those checks mean anything; while it is Nothing they all return False.
''' </summary>
Private Shared _Edition As String
Public Shared ReadOnly Property Edition() As String
Get
Return _Edition
End Get
End Property

''' <summary>
''' Returns True only when the key exists in StoredSN and its list contains the current
''' SerialNumber; an unknown key or an unset serial gives False.
''' </summary>
Public Shared Function CheckCustomOption(ByVal Company As String) As Boolean
Dim Result As Boolean = False
        Dim sn As Hashtable = StoredSN
        If sn.ContainsKey(Company) Then
            If DirectCast(sn(Company), ArrayList).Contains(SerialNumber) Then
                Result = True
            Else
                Result = False
            End If
        Else
            Result = False
        End If
Return Result
End Function
''' <summary>
''' Builds a new table on every read, decrypting each entry again; each key maps to an ArrayList of
''' one or more decrypted values.
''' </summary>
Private Shared ReadOnly Property StoredSN() As Hashtable
Get
            Dim SN As New Hashtable
            Dim L2 As New ArrayList
            L2.Add(Encryption.Decrypt("ZIJKdglI3PSichsx4+wJ2A==", "ENCRYPTION_KEY_PLACEHOLDER"))
            SN.Add("WelvoVia", L2)

            Dim L3 As New ArrayList
            L3.Add(Encryption.Decrypt("osZ2O8o+7tj856NlxHdQ1g==", "ENCRYPTION_KEY_PLACEHOLDER"))
            SN.Add("Quamenix", L3)

            Dim L4 As New ArrayList
            L4.Add(Encryption.Decrypt("ASqBdP7ayE3by2646gx+JA==", "ENCRYPTION_KEY_PLACEHOLDER"))
            L4.Add(Encryption.Decrypt("zwUWP7v5vFaTPokX+dhluQ==", "ENCRYPTION_KEY_PLACEHOLDER"))
            L4.Add(Encryption.Decrypt("UZsUXJ4QJFcTTAY2g/K0eQ==", "ENCRYPTION_KEY_PLACEHOLDER"))
            SN.Add("PrideLor", L4)

            Dim L5 As New ArrayList
            L5.Add(Encryption.Decrypt("g0ZTTxSwHSEx0hI6EW+K0A==", "ENCRYPTION_KEY_PLACEHOLDER"))
            L5.Add(Encryption.Decrypt("aAC5/jUmOVlxna7wcdhgOA==", "ENCRYPTION_KEY_PLACEHOLDER"))
            SN.Add("Icon", L5)

            Dim L7 As New ArrayList
            L7.Add(Encryption.Decrypt("6K7huxNxdKGU1QhHO1BdMA==", "ENCRYPTION_KEY_PLACEHOLDER"))
            SN.Add("Wellspring", L7)

            Return SN
End Get
End Property
Public Shared Sub Init()
Init(Nothing)
End Sub
    ''' <summary>
    ''' Stores the argument table, starts logging, then creates and loads the plugin controller
    ''' unless the PluginController property already did so.
    ''' </summary>
    Public Shared Sub Init(ByVal args As Hashtable)
        _args = args
        Call Logging.Init()

        If _PluginController Is Nothing Then
            _PluginController = New PluginController
            PluginController.LoadPanelTypes()
        End If
    End Sub

    ''' <summary>
    ''' Never returns Nothing: if Init was not called, or was called with Nothing, an empty table is
    ''' created and kept.
    ''' </summary>
    Public Shared ReadOnly Property Args() As Hashtable
        Get
            If _args Is Nothing Then _args = New Hashtable
            Return _args
        End Get
    End Property

    Public Shared Property ErrorName() As String
        Get
            Return _ErrorName
        End Get
        Set(ByVal value As String)
            _ErrorName = value
        End Set
    End Property

    Public Shared Property ErrorEmail() As String
        Get
            Return _ErrorEmail
        End Get
        Set(ByVal value As String)
            _ErrorEmail = value
        End Set
    End Property

''' <summary>
''' Any exception is swallowed, so the result can be Nothing if the palette cannot be built.
''' </summary>
Public Shared ReadOnly Property ColorScheme() As Color()
Get
Try
	If _ColorScheme Is Nothing OrElse _ColorScheme.Length = 0 Then
		Dim Chart As New Chart
		Dim cols As New ArrayList
		cols.AddRange(Chart.Palette)
		' Removals run from the highest index down, so each removal leaves the positions of the
		' indices still to be removed unchanged. Removing 2 first would shift the entry at 45 to
		' 44.
		cols.RemoveAt(45)
		cols.RemoveAt(41)
		cols.RemoveAt(23)
		cols.RemoveAt(20)
		cols.RemoveAt(19)
		cols.RemoveAt(18)
		cols.RemoveAt(17)
		cols.RemoveAt(10)
		cols.RemoveAt(7)
		cols.RemoveAt(3)
		cols.RemoveAt(2)
		' Caching the array means the palette is trimmed once; later reads skip the Chart creation
		' entirely.
		_ColorScheme = DirectCast(cols.ToArray(GetType(Color)), Color())
		Chart.Dispose()
		Chart = Nothing
	End If
Catch ex As Exception

End Try
Return _ColorScheme
End Get
End Property

''' <summary>
''' This is the top of the edition ladder; every property below it includes the editions above it.
''' "Admin" counts here as well as the other top value.
''' </summary>
Public Shared ReadOnly Property IsWelvoViaEdition() As Boolean
Get
If Edition = "WelvoVia Results" OrElse Edition = "Admin" Then
	Return True
Else
	Return False
End If
End Get
End Property

    Public Shared ReadOnly Property IsAlertsEdition() As Boolean
        Get
            If IsWelvoViaEdition OrElse Edition = "Alerts" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Alerts editions also pass this check, so Alerts sits level with Admin below the top tier.
    ''' </summary>
    Public Shared ReadOnly Property IsAdminEdition() As Boolean
        Get
            If IsWelvoViaEdition OrElse Edition = "Admin" OrElse Edition = "Alerts" Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
''' <summary>
''' Uses Or rather than OrElse, so Edition is compared even when IsAdminEdition is already True; the
''' result is the same.
''' </summary>
Public Shared ReadOnly Property IsManagerEdition() As Boolean
Get
If IsAdminEdition Or Edition = "Manager" Then
	Return True
Else
	Return False
End If
End Get
End Property
Public Shared ReadOnly Property IsPersonalEdition() As Boolean
Get
Return IsPersonalEdition(True)
End Get
End Property
''' <summary>
''' With True the check includes every higher edition; with False only an exact "Personal" matches.
''' </summary>
Public Shared ReadOnly Property IsPersonalEdition(ByVal PersonalOrHigher As Boolean) As Boolean
Get
If PersonalOrHigher Then
	If IsManagerEdition Or Edition = "Personal" Then
		Return True
	Else
		Return False
	End If
Else
	If Edition = "Personal" Then
		Return True
	Else
		Return False
	End If
End If
End Get
End Property
Public Shared ReadOnly Property IsExpressEdition() As Boolean
Get
Return IsExpressEdition(True)
End Get
End Property
''' <summary>
''' "None" is treated as Express here, so reduced mode still passes Express checks. With
''' ExpressOrHigher True, every edition on the ladder returns True.
''' </summary>
Public Shared ReadOnly Property IsExpressEdition(ByVal ExpressOrHigher As Boolean) As Boolean
Get
If ExpressOrHigher Then
	If IsPersonalEdition OrElse Edition = "Express" OrElse Edition = "None" Then
		Return True
	Else
		Return False
	End If
Else
	If Edition = "Express" OrElse Edition = "None" Then
		Return True
	Else
		Return False
	End If
End If
End Get
End Property
''' <summary>
''' Only the exact edition "None" counts as reduced mode.
''' </summary>
Public Shared ReadOnly Property IsInReducedMode() As Boolean
Get
If Edition = "None" Then
	Return True
Else
	Return False
End If
End Get
End Property

''' <summary>
''' Returns True only when the registry key exists and the folder and the file it names both exist
''' on disk.
''' </summary>
Public Shared ReadOnly Property IsAlertsInstalled() As Boolean
Get
Dim regKey As Microsoft.Win32.RegistryKey
Dim InstallPath As String
Dim UIFile As String
regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\WelvoViaResults\\WelvoViaAlerts\\", False)
If Not regKey Is Nothing Then
	InstallPath = CStr(regKey.GetValue("InstallPath"))
	UIFile = CStr(regKey.GetValue("UIFile"))
	regKey.Close()
	If Directory.Exists(InstallPath) Then
		If File.Exists(InstallPath & "\" & UIFile) Then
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
''' <summary>
''' A first line read from a file under common application data takes priority over the registry.
''' Any failure in either path, including an absent registry key, falls back to the fixed default
''' folder.
''' </summary>
Public Shared ReadOnly Property InstallPath() As String
Get
Try
	Dim CommonDocsFolder As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\WelvoVia Results\WelvoVia Dashboard"
	Dim InstallPathFile As String = CommonDocsFolder & "\InstallPath.dat"
	If File.Exists(InstallPathFile) Then
		Dim sr As New StreamReader(InstallPathFile)
		' Only the first line is used, trimmed of surrounding spaces.
		Dim Line As String = Trim(sr.ReadLine)
		sr.Close()
		Return Line
	Else
		Dim regKey As Microsoft.Win32.RegistryKey
		Dim RegInstallPath As String
		regKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\WelvoViaResults\\WelvoViaDash", False)
		RegInstallPath = CStr(regKey.GetValue("InstallPath"))
		regKey.Close()
		Return RegInstallPath
	End If
Catch
	Return "C:\Program Files (x86)\WelvoVia Results\WelvoVia Dashboard"
End Try
End Get
End Property
''' <summary>
''' Every read can change the disk. It creates the parent and subfolder if needed and moves files
''' into the subfolder.
''' </summary>
Public Shared ReadOnly Property AppDataFolder() As String
Get
Dim AppPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results"
'We will migrate the old, existing files to the WelvoVia Dashboard folder if it doesn't exist, so that there will be no need to download new license keys
If Not Directory.Exists(AppPath) Then Directory.CreateDirectory(AppPath)
' When the subfolder is first created, every file directly in the parent folder is moved into it.
' On later reads only TLDReg.dat is moved, so other files left in the parent stay there. Failed
' moves, for example when the target already exists, are ignored.
If Not Directory.Exists(AppPath & "\WelvoVia Dashboard") Then
	Directory.CreateDirectory(AppPath & "\WelvoVia Dashboard")
	For Each OldFile As String In Directory.GetFiles(AppPath)
		Try
			File.Move(OldFile, AppPath & "\WelvoVia Dashboard\" & Path.GetFileName(OldFile))
		Catch ex As Exception
		End Try
	Next
Else
	For Each OldFile As String In Directory.GetFiles(AppPath)
		Try
			If Path.GetFileName(OldFile) = "TLDReg.dat" Then File.Move(OldFile, AppPath & "\WelvoVia Dashboard\" & Path.GetFileName(OldFile))
		Catch ex As Exception
		End Try
	Next
End If
AppPath += "\WelvoVia Dashboard"
Return AppPath
End Get
End Property
Public Shared ReadOnly Property PluginsFolder() As String
Get
Return Globals.InstallPath & "\Plugins"
End Get
End Property
''' <summary>
''' An unset or empty value falls back to "Dashboard Saves" under My Documents; assigning an empty
''' string restores that default.
''' </summary>
Public Shared Property SavesFolder() As String
Get
If String.IsNullOrEmpty(_DashSavesPath) Then
	Return System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\Dashboard Saves"
Else
	Return _DashSavesPath
End If

End Get
Set(ByVal value As String)
_DashSavesPath = value
End Set
End Property
''' <summary>
''' Reading this goes through AppDataFolder, so it can create folders and move files as a side
''' effect.
''' </summary>
Public Shared ReadOnly Property GlobalSettingsPath() As String
Get
Return AppDataFolder & "\WelvoViaDash.xml"
End Get
End Property

''' <summary>
''' Defaults to the start of the day for keywords such as "Today" and "Tomorrow".
''' </summary>
Public Shared Function GetDateFromString(ByVal d As String) As DateTime
        Return GetDateFromString(d, True)
    End Function

    Public Shared Function GetFormattedDateString(ByVal d As DateTime) As String
        Return d.ToShortDateString & " " & d.ToShortTimeString
    End Function

    ''' <summary>
    ''' Accepts a keyword or a parseable date with an optional "+N" or "-N" day offset; a "bd"
    ''' suffix counts weekdays only. Trace of "Today + 3bd": d becomes "Today", Operation "+",
    ''' Modifier "3bd", then Options "bd" and Modifier "3". Today resolves to midnight, and
    ''' AdjustDate adds three weekdays. Any failure returns Now.
    ''' </summary>
    Public Shared Function GetDateFromString(ByVal d As String, ByVal UseBeginningOfDay As Boolean) As DateTime
        Dim Result As DateTime
        Dim origD As String = d
        Dim Operation As String = ""
        Dim Modifier As String = ""
        Dim Options As String = ""
        If d.Contains("+") OrElse d.Contains("-") Then
            If d.Contains("+") Then
                ' The first "+" splits the string. The "-" branch below uses the last "-" and runs
                ' only when the whole string is not a valid date, so a hyphenated date that IsDate
                ' accepts stays whole.
                d = Trim(origD.Substring(0, origD.IndexOf("+")))
                Operation = "+"
                Modifier = Trim(origD.Substring(origD.IndexOf("+") + 1)).ToLower
            ElseIf d.Contains("-") AndAlso Not IsDate(origD) Then
                d = Trim(origD.Substring(0, origD.LastIndexOf("-")))
                Operation = "-"
                Modifier = Trim(origD.Substring(origD.LastIndexOf("-") + 1)).ToLower
            End If
            If Not String.IsNullOrEmpty(Modifier) AndAlso Modifier.Contains("bd") Then
                Options = "bd"
                Modifier = Trim(Modifier.Replace("bd", ""))
            End If
            ' A non-numeric offset cancels the split, and the whole original string goes to the
            ' keyword match or to DateTime.Parse.
            If Not IsNumeric(Modifier) Then
                d = origD
                Operation = ""
                Modifier = ""
                Options = ""
            End If
        End If

        Try
            Select Case Trim(d)
                Case "Yesterday"
                    Result = Now.Subtract(New TimeSpan(1, 0, 0, 0))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                ' With UseBeginningOfDay False this yields midnight two days ahead, the start of
                ' the day after tomorrow, rather than midnight tomorrow.
                Case "Tomorrow"
                    If UseBeginningOfDay Then
                        Result = Now.AddDays(1)
                    Else
                        Result = Now.AddDays(2)
                    End If
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                ' Forward ranges end at 23:59:59 of the target day, while backward ranges start at
                ' 00:00:00.
                Case "Next Week"
                    Result = Now.AddDays(7)
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 23, 59, 59)
                Case "Today"
                    Result = Now
                    If UseBeginningOfDay Then
                        Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                    Else
                        Result = New DateTime(Result.Year, Result.Month, Result.Day, 23, 59, 59)
                    End If
                Case "Last Week"
                    Result = Now.Subtract(New TimeSpan(7, 0, 0, 0))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                Case "Next 30 Days"
                    Result = Now.AddDays(30)
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 23, 59, 59)
                Case "Next 60 Days"
                    Result = Now.AddDays(60)
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 23, 59, 59)
                Case "Next 90 Days"
                    Result = Now.AddDays(90)
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 23, 59, 59)
                Case "Next 180 Days"
                    Result = Now.AddDays(180)
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 23, 59, 59)
                Case "Last 30 Days"
                    Result = Now.Subtract(New TimeSpan(30, 0, 0, 0))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                Case "Last 60 Days"
                    Result = Now.Subtract(New TimeSpan(60, 0, 0, 0))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                Case "Last 90 Days"
                    Result = Now.Subtract(New TimeSpan(90, 0, 0, 0))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                Case "Last 180 Days"
                    Result = Now.Subtract(New TimeSpan(180, 0, 0, 0))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                ' DayOfWeek counts from Sunday as 0, so on a Wednesday (3) this steps back three
                ' days to Sunday at midnight.
                Case "Start of Week"
                    Result = Now.Subtract(New TimeSpan(Int(Now.DayOfWeek), 0, 0, 0))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                ' On a Wednesday this adds 7 - 3 = 4 days, giving the next Sunday at midnight. On
                ' a Sunday it adds a full 7 days.
                Case "End of Week"
                    Result = Now.AddDays(7 - Int(Now.DayOfWeek))
                    Result = New DateTime(Result.Year, Result.Month, Result.Day, 0, 0, 0)
                Case "Start of Month"
                    Result = New DateTime(Now.Year, Now.Month, 1)
                Case "End of Month"
                    Result = New DateTime(Now.Year, Now.Month, Date.DaysInMonth(Now.Year, Now.Month), 23, 59, 59)
                Case "Start of Quarter"
                    ' Month - 1 gives 0 to 11, and each group of three is one quarter. For May, 4
                    ' falls in 3 to 5, so the result is 1 April.
                    Select Case Now.Month - 1
                        Case 0, 1, 2
                            Result = New DateTime(Now.Year, 1, 1)
                        Case 3, 4, 5
                            Result = New DateTime(Now.Year, 4, 1)
                        Case 6, 7, 8
                            Result = New DateTime(Now.Year, 7, 1)
                        Case 9, 10, 11
                            Result = New DateTime(Now.Year, 10, 1)
                    End Select
                Case "End of Quarter"
                    Select Case Now.Month - 1
                        Case 0, 1, 2
                            Result = New DateTime(Now.Year, 3, Date.DaysInMonth(Now.Year, 3), 23, 59, 59)
                        Case 3, 4, 5
                            Result = New DateTime(Now.Year, 6, Date.DaysInMonth(Now.Year, 6), 23, 59, 59)
                        Case 6, 7, 8
                            Result = New DateTime(Now.Year, 9, Date.DaysInMonth(Now.Year, 9), 23, 59, 59)
                        Case 9, 10, 11
                            Result = New DateTime(Now.Year, 12, Date.DaysInMonth(Now.Year, 12), 23, 59, 59)
                    End Select
                Case "Start of Year"
                    Result = New DateTime(Now.Year, 1, 1)
                Case "End of Year"
                    Result = New DateTime(Now.Year, 12, 31, 23, 59, 59)
                ' An empty string after trimming, which includes a bare "+5", gives today at
                ' midnight before the offset is applied.
                Case ""
                    Result = New DateTime(Now.Year, Now.Month, Now.Day)
                Case Else
                    Try
                        Result = DateTime.Parse(d)
                        ' Parsed dates before 1900 or after 1 January 2100 raise an exception, and
                        ' the catch below replaces them with Now.
                        If Result < New DateTime(1900, 1, 1) Or Result > New DateTime(2100, 1, 1) Then Throw New Exception("Date is out of range")
                    Catch ex As Exception
                        Result = Now
                    End Try
            End Select
            If Not Operation = "" Then
                ' The offset is applied after the base date is resolved, so "Start of Month + 1"
                ' is the second day of the month.
                Result = AdjustDate(Result, Operation, CDbl(Modifier), Options)
            End If
        Catch ex As Exception
            Result = Now
        End Try

        Return Result
    End Function


    ''' <summary>
    ''' Plain offsets move by whole days. With "bd", each step moves one day, and a step landing on
    ''' Saturday or Sunday does not count. Starting Friday with +3 bd steps through Sat, Sun, Mon,
    ''' Tue and Wed, and ends on Wednesday. Operators other than "+" or "-" return the date
    ''' unchanged.
    ''' </summary>
    Private Shared Function AdjustDate(ByVal d As DateTime, ByVal op As String, ByVal value As Double, ByVal options As String) As DateTime

        If op = "+" Then
            If Not String.IsNullOrEmpty(options) AndAlso options = "bd" Then
                For i As Integer = 1 To CInt(value)
                    d = d.AddDays(1)
                    If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then
                        ' Decrementing the loop counter makes the For loop run one more time, so
                        ' weekend days are skipped rather than counted.
                        i -= 1
                    End If
                Next
            Else
                d = d.AddDays(value)
            End If
        ElseIf op = "-" Then
            If Not String.IsNullOrEmpty(options) AndAlso options = "bd" Then
                For i As Integer = 1 To CInt(value)
                    d = d.Subtract(New TimeSpan(1, 0, 0, 0))
                    If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then
                        i -= 1
                    End If
                Next
            Else
                ' The value is rounded to whole days by CInt here, while the plain "+" branch
                ' above keeps any fraction through AddDays.
                d = d.Subtract(New TimeSpan(CInt(value), 0, 0, 0))
            End If
        End If
        Return d
    End Function

    ''' <summary>
    ''' Encodes the BinaryFormatter output as Base64 so it can be stored as text; DeserializeObject
    ''' reverses it. Any serialization failure, such as a non-serializable type, returns an empty
    ''' string.
    ''' </summary>
    Public Shared Function SerializeObject(ByVal obj As Object) As String
        Dim serializer As New BinaryFormatter
        Dim ms As New MemoryStream
        Try
            serializer.Serialize(ms, obj)
            Return Convert.ToBase64String(ms.ToArray())
        Catch
            Return String.Empty
        Finally
            ms.Close()
        End Try
    End Function

    ''' <summary>
    ''' An empty string returns Nothing. Invalid Base64 throws from Convert.FromBase64String before
    ''' the Try, and deserialization errors pass through the Finally to the caller.
    ''' </summary>
    Public Shared Function DeserializeObject(ByVal data As String) As Object
        Dim serializer As New BinaryFormatter
        If data = "" Then Return Nothing
        Dim ms As New MemoryStream(Convert.FromBase64String(data))
        Try
            If data <> "" Then
                Return serializer.Deserialize(ms)
            End If
        Finally
            If Not ms Is Nothing Then ms.Close()
        End Try
        Return Nothing
    End Function

    Public Shared Function ConvertRTFToText(ByVal RTF As String) As String
        ' Only text containing the "{\rtf" header is passed through a RichTextBox to strip
        ' formatting; other text keeps its characters apart from line breaks.
        If RTF.IndexOf("{\rtf") <> -1 Then
            Dim rtb As New RichTextBox
            rtb.Rtf = RTF
            RTF = rtb.Text
            rtb.Dispose()
        End If
        ' Each line-break character becomes one space, so a CR LF pair turns into two spaces.
        RTF = RTF.Replace(Chr(10).ToString, " ")
        RTF = RTF.Replace(Chr(13).ToString, " ")
        Return RTF
    End Function

    ''' <summary>
    ''' Starts with an attempt count of 1, so a single retry after launching Outlook is possible.
    ''' </summary>
    Public Shared Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String) As Boolean
        Return SendEmailViaOutlook(ToEmail, Subject, Message, 1)
    End Function

    ''' <summary>
    ''' Opens a plain-text draft in Outlook for the user rather than sending it, and appends a fixed
    ''' footer to the body. Returns True once the draft is displayed.
    ''' </summary>
    Public Shared Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String, ByVal TimesRun As Int32) As Boolean
        Try
            Dim oAP As New Microsoft.Office.Interop.Outlook.ApplicationClass
            Dim oMail As Microsoft.Office.Interop.Outlook.MailItem = oAP.CreateItem(Microsoft.Office.Interop.Outlook.OlItemType.olMailItem)
            oMail.BodyFormat = Microsoft.Office.Interop.Outlook.OlBodyFormat.olFormatPlain
            oMail.To = ToEmail
            oMail.Subject = Subject
            oMail.Body = Message & vbCrLf & vbCrLf & "This message was sent using the WelvoVia Dashboard.  http://www.vendor.example/products/dashboard/index.htm"
            oMail.Display()
        Catch ex As System.Runtime.InteropServices.COMException
            ' On the first COM failure it launches Outlook, waits two seconds and retries once
            ' with a higher count. A second COM failure, or a failure to launch, returns False.
            If TimesRun <= 1 Then
                Try
                    System.Diagnostics.Process.Start("Outlook.exe")
                    Threading.Thread.Sleep(2000)
                    Return SendEmailViaOutlook(ToEmail, Subject, Message, TimesRun + 1)
                Catch exc As Exception
                    Return False
                End Try
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function
End Class
