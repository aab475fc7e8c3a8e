Imports System.IO
Imports System.Net

''' <summary>
''' Activation routines
''' </summary>
''' <remarks></remarks>
Public Class ActivationHelper

    Public Property ProductName() As String
    Public Property CodeKeys() As Hashtable
    Private _ContactInfo As ContactInfo

    Public Property TrialFilename() As String
    Public Property ActivationFile() As String

    ''' <summary>
    ''' Verify the product license.
    ''' </summary>
    ''' <param name="ShowActivationScreen">True if we should show the activation screen.</param>
    ''' <param name="ShowMessages">True if we should show a trial message (or not) during the trial period.</param>
    ''' <returns>The EditionName of the Activation Key that the user typed in.</returns>
    ''' <remarks></remarks>
    Public Function VerifyActivation(ByVal ShowActivationScreen As Boolean, ByVal ShowMessages As Boolean, _
                                     ByVal TrialEdition As String, ByVal TrialFilename As String, ByVal ActivationFilename As String, _
                                     ByVal ContactInfo As ContactInfo) As String
        Log.WriteToLog("Verifying activation", Log.DiagnosticLevel.InfoLog)
        Me.TrialFilename = TrialFilename
        Me.ActivationFile = ActivationFilename
        Dim val As String = ""
        Dim unlocks() As String
        Dim EditionName As String
        For i As Integer = 0 To 5
            Dim v As String = ""
            If i > 0 Then v = i
            val = GetSerialNumber(v)
            unlocks = GetUnlockCode(v)
            Log.WriteToLog("Serial Number is " & val, Log.DiagnosticLevel.InfoLog)
            For Each un As String In unlocks
                Log.WriteToLog("Unlock is " & un, Log.DiagnosticLevel.InfoLog)
                If VerifyCode(val, un) Then
                    Log.WriteToLog("Activation Successful", Log.DiagnosticLevel.InfoLog)
                    Return GetEdition(val)
                End If
            Next
        Next

        Log.WriteToLog("Not activated", Log.DiagnosticLevel.InfoLog)

        Try

            'Click "Activate now"
            Dim msg As String = ""
            Log.WriteToLog("Show activation screen? " & ShowActivationScreen, Log.DiagnosticLevel.InfoLog)
            If ShowActivationScreen Then
                Try
                    Dim activatediag As New ActivationDialog(Me)
                    activatediag.TLRProductName = ProductName
                    activatediag.ContactInfo = ContactInfo
                    If activatediag.ShowDialog() = DialogResult.OK Then
                        val = GetSerialNumber("")
                        unlocks = GetUnlockCode("")
                        For Each un As String In unlocks
                            If VerifyCode(val, un) Then
                                EditionName = GetEdition(val)
                                Return EditionName
                            End If
                        Next
                    End If
                Catch ex As Exception
                    Log.WriteToLog(ex.ToString, Log.DiagnosticLevel.ErrorLog)

                End Try
            End If

            'Check for trial file
            'Look in ProgramData/WelvoVia, if no file, look in system folder
            Dim localpath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
                & "\WelvoVia Results\" & ProductName

            Dim trialfile As String = localpath & "\" & Me.TrialFilename
            If Not File.Exists(trialfile) Then
                Dim syspath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
                trialfile = syspath & "\" & Me.TrialFilename
            End If

            If File.Exists(trialfile) Then
                'Does it contain a date?
                'Read the encrypted file
                Dim sr As New StreamReader(trialfile)
                Dim encr As String = sr.ReadLine()
                sr.Close()

                'This is the overall date from which we count 30 days.
                Dim dt As DateTime
                'Decrypt the file and look for a date.
                If Not DateTime.TryParse(Encryption.Decrypt(encr, ""), dt) Then
                    dt = DateTime.MinValue
                End If

                If dt > Now.AddDays(1) Then
                    File.Delete(trialfile)
                    Dim sw As New StreamWriter(trialfile, False)
                    sw.WriteLine(Encryption.Encrypt(CStr(New DateTime(2000, 1, 1)), "TRIAL_KEY_PLACEHOLDER"))
                    sw.Close()
                    'the person has modified the trial file.  Failed.
                    EditionName = "None"
                    Return EditionName
                End If

                'Check if the trial time has expired
                'The trial time count begins at the encrypted date plus 30 days.
                If dt.AddDays(30) > Now() Then
                    'Trial has not expired yet.
                    Try
                        EditionName = TrialEdition
                        Return EditionName
                    Catch ex As Exception

                    End Try

                End If
            End If

            EditionName = "None"
            Return EditionName

        Catch ex As Exception
            EditionName = "None"
            Return EditionName
        End Try

    End Function

    ''' <summary>
    ''' Verify the current activation and automatically activates based on certain settings.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerifyAutoActivation() As Boolean
        Dim tldfile As String = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\TLDesignerSN.txt"
        Try
            'Check for TLDesignerSN.txt
            If Not File.Exists(tldfile) Then
                'Check for TLDesignerSN.txt in c:\
                tldfile = "C:\TLDesignerSN.txt"
                If Not File.Exists(tldfile) Then
                    tldfile = ""
                End If
            End If

            If tldfile <> "" Then
                'We found the file.  Let's read it.
                Dim fs As New StreamReader(tldfile)
                Dim racfile As String = fs.ReadToEnd
                fs.Close()
                Dim encracfile As String = Encryption.Encrypt(racfile, "AUTO_ACTIVATION_KEY_PLACEHOLDER")
                If encracfile = "G6D8yl7H9Amk1icFIiHtCA==" Then
                    'Then auto-activation.
                    Dim computername As String = UCase(Dns.GetHostName)
                    If computername.Contains("SITE-WS") Then
                        Log.WriteToLog("Using auto activation", Log.DiagnosticLevel.InfoLog, False)
                        Return True
                    Else
                        Return False
                    End If
                End If

                'Check for other potential users.
                If encracfile = "IFkNVDvnG0NUZKWL49+Vxg==" Then
                    'Auto-activation for another site
                    Dim computername As String = UCase(Dns.GetHostName)
                    If computername.ToUpper.StartsWith("GALSAVO") Then
                        Log.WriteToLog("Using auto activation", Log.DiagnosticLevel.InfoLog, False)
                        Return True
                    End If
                End If

            End If
        Catch ex As Exception

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Gets the serial number from the activation file folder.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSerialNumber(ByVal Alt As String) As String
        Try
            Dim appfolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
             & "\WelvoVia Results\" & ProductName
            'Create folder if necessary
            If Not Directory.Exists(appfolder) Then
                Directory.CreateDirectory(appfolder)
            End If


            Dim actfile As String
            'For the registry file, we want to use the folder in c:\windows\system32
            If Environment.UserName <> "SYSTEM" Then
                actfile = appfolder & "\" & Me.ActivationFile & Alt & ".dat"
            Else
                actfile = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\" & Me.ActivationFile & ".dat"
            End If
            If File.Exists(actfile) Then
                Dim sr As New StreamReader(actfile)
                Dim allfile As String = sr.ReadToEnd()
                sr.Close()
                Dim accfile() As String = allfile.Split("|")
                For Each str As String In accfile
                    If allfile.Contains("*") Then
                        Return allfile.Substring(0, allfile.IndexOf("*"))
                    End If
                Next
            End If

        Catch
        End Try
        Return ""

    End Function
    Private Function GetUnlockCode(ByVal Alt As String) As String()
        Try
            Dim appfolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) _
            & "\WelvoVia Results\" & ProductName
            'Create folder if necessary
            If Not Directory.Exists(appfolder) Then
                Directory.CreateDirectory(appfolder)
            End If


            Dim actfile As String
            'For the registry file, we want to use the folder in c:\windows\system32
            If Environment.UserName <> "SYSTEM" Then
                actfile = appfolder & "\" & Me.ActivationFile & Alt & ".dat"
            Else
                actfile = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\" & Me.ActivationFile & ".dat"
            End If
            If File.Exists(actfile) Then
                Dim sr As New StreamReader(actfile)
                Dim allfile As String = sr.ReadToEnd()
                sr.Close()
                Dim unlocks As New ArrayList
                Dim actfilese() As String = allfile.Split("|")
                Dim i As Integer = 0
                For Each str As String In actfilese
                    If i <= 10 Then 'Only the first keys in the file are read
                        If allfile.Contains("*") Then
                            unlocks.Add(str.Substring(allfile.IndexOf("*") + 1))
                        End If
                    End If
                    i += 1
                Next
                Return unlocks.ToArray(GetType(String))
            End If

        Catch
        End Try
        Return New String() {}
    End Function

    Public Sub New()
        Randomize() 'Set Time as random seed
    End Sub

    Public Function NumDaysLeftInTrial() As Integer
        Dim localpath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
               & "\WelvoVia Results\" & ProductName

        Dim trialfile As String = localpath & "\" & Me.TrialFilename
        If Not File.Exists(trialfile) Then
            Dim syspath As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
            trialfile = syspath & "\" & Me.TrialFilename
        End If

        If File.Exists(trialfile) Then

            'Read the encrypted file
            Dim sr As New StreamReader(trialfile)
            Dim encr As String = sr.ReadLine()
            sr.Close()

            'This is the overall date from which we count 30 days.
            Dim dt As DateTime
            'Decrypt the file and look for a date.
            If Not DateTime.TryParse(Encryption.Decrypt(encr, ""), dt) Then
                dt = DateTime.MinValue
            End If

            'Check if the trial time has expired
            'The trial time count begins at the encrypted date plus 30 days.
            If dt.AddDays(30) > Now() Then
                'Trial has not expired yet.
                Dim numdays As Integer = dt.AddDays(30).Subtract(Now()).Days
                Return numdays

            Else
                Return 0
            End If

        End If

        Return 0

    End Function

    Public Function HasValidSN() As Boolean
        'Check if we have a valid SN
        Dim edition As String = GetEdition(GetSerialNumber(""))
        Return If(edition = "None", False, True)

    End Function

    ''' <summary>
    ''' Get the edition from Serial Number given.
    ''' </summary>
    ''' <param name="SerialNumber">The serial number as string</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetEdition(ByVal SerialNumber As String) As String
        If SerialNumber Is Nothing OrElse SerialNumber.Length <= 1 Then Return "None"

        If SerialNumber = Encryption.Decrypt("gQlUwtxTXOGl3dUKBEO4YQ==", "SERIAL_KEY_PLACEHOLDER") Then
            Return "WelvoVia Results"
        End If

        'Get the EditionName by looking up the corresponding letter in the dictionary
        Dim c As Char = SerialNumber(1)
        If CodeKeys.ContainsKey(c) Then
            Return CodeKeys(c)
        Else
            Return "None"
        End If

    End Function

#Region "Code Verification"

    ''' <summary>
    ''' Verify the code given the SN and the unlock code
    ''' </summary>
    ''' <param name="SN"></param>
    ''' <param name="Unlock"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function VerifyCode(ByVal SN As String, ByVal Unlock As String) As Boolean
        If SN = "Lite" Then
            Return True
        Else
            'Configured for older version.  WontWork if New version.
            Dim newsn() As String = Split(SN, "-")
            Dim s, newst As String
            'Take Last Dash.  Add One.  Concatenate them each serial.
            If newsn.Length < 4 Then Return VerifyCodeNew(SN, Unlock)

            Dim lastc As Byte 'Position of last character
            Dim last, newlast As Char
            newst = ""
            For Each s In newsn
                If s.Length < 3 Then Return False
                If Asc(s.Chars(2)) > 60 Then
                    lastc = s.Length - 1
                Else
                    lastc = 0  '0 if ascii of 3rd character is 60 or less
                End If

                If s.Chars(lastc) = "9" Then
                    newlast = "0"
                Else
                    newlast = Chr(Asc(s.Chars(lastc)) + 1)
                End If
                newst += newlast
            Next

            'What happens if the last unlock did not add 1?
            last = GetComputerName()(GetComputerName.Length - 2)
            newst += Chr(Asc(CStr(IIf(last = "Z" Or last = "z", "y", last))) + 1)

            If UCase(Unlock) = UCase(newst) Then
                Return True
            Else
                'We can keep the earlier logic to be consistent but use the new method to make new keys.
                Return VerifyCodeNew(SN, Unlock)
            End If

        End If
    End Function

    ''' <summary>
    ''' Verify the new method of verification.
    ''' </summary>
    ''' <param name="SN"></param>
    ''' <param name="UnLock"></param>
    ''' <returns></returns>
    ''' <remarks>Only new version works with the new serial number or unlock code.  Add up the unicode equivalents for the serial.
    ''' As for the unlock code, keep adding the unlock equivalent of the computername until you reach the last letter, for which you sum all but the last letter.</remarks>
    Private Function VerifyCodeNew(ByVal SN As String, ByVal UnLock As String) As Boolean
        If SN.Length <> 9 AndAlso SN.Length <> 11 Then
            Return False
        End If

        If Trim(UnLock) = Trim(GetUnlockCodeNew11(SN, GetComputerName)) Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Gets the computer name of the current machine
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetComputerName() As String
        Return Dns.GetHostName
    End Function
#End Region

#Region "New Verification System"

    Public Function GetUnlockCodeNew11(ByVal SN As String, ByVal ComputerName As String) As String
        If SN.Length <> 9 AndAlso SN.Length <> 11 Then
            Return "invalidsn"
        End If

        Dim total As Long
        'long for future computers' (and sns)
        For Each c As Char In SN
            total += Asc(c)
        Next
        Dim code As String = CStr(total)

        code += "-" + CStr(Asc(ComputerName.Substring(ComputerName.Length - 1)))
        Return code
    End Function

#End Region


End Class
