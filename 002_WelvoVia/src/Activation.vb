' Works out which edition string the program runs as, from registration files or else a dated
' trial file. VerifyActivation reads TLDReg.dat and TLDReg1.dat to TLDReg5.dat (or DashReg.dat in
' the System folder under the SYSTEM account), pairs the serial from GetSerialNumber with each
' code from GetUnlockCode, and returns the edition GetEdition gives the first pair VerifyCode
' accepts. Failing that, it can show the Activate dialog and recheck, then reads tldash.dat for a
' trial start date, giving "Manager" inside 30 days and "None" otherwise. VerifyCode checks a
' dash-separated serial scheme against the host name and falls through to the nine-character
' scheme, whose codes GetUnlockCode1 and GetUnlockCodeNew build.
Imports System.IO
Imports System.Net

'
'Handles Activation of TLDash.
'
Public Class Activation

#Region "Activation"

    'returns edition that has been unlocked, it does serial key and trial period checks
    'if trial period is expired it checks for employee license
    Public Function VerifyActivation(ByVal ShowActivationScreen As Boolean) As String
        ' Shows messages by default.
        Return VerifyActivation(ShowActivationScreen, True)
    End Function

    Public Function VerifyActivation(ByVal ShowActivationScreen As Boolean, ByVal ShowMessages As Boolean) As String
        Logging.WriteToLog("Verifying activation", Logging.DiagnosticLevel.InfoLog)
        Dim sEdition As String
        Dim sSerialNumber As String = ""

        ' a = 0 gives an empty suffix (TLDReg.dat), 1 to 5 give TLDReg1.dat to TLDReg5.dat; the
        ' first accepted pair in any file wins.
        For a As Integer = 0 To 5
            Dim sAlt As String = ""
            If a > 0 Then
                sAlt = a
            End If
            sSerialNumber = GetSerialNumber(sAlt)
            Dim aUnlockCode() As String = GetUnlockCode(sAlt)
            Logging.WriteToLog("Serial Number is " & sSerialNumber, Logging.DiagnosticLevel.InfoLog)
            For Each sUnlockCode As String In aUnlockCode
                Logging.WriteToLog("Unlock is " & sUnlockCode, Logging.DiagnosticLevel.InfoLog)
                If VerifyCode(sSerialNumber, sUnlockCode) = True Then
                    Logging.WriteToLog("Activation Successful", Logging.DiagnosticLevel.InfoLog)
                    sEdition = GetEdition(sSerialNumber)

                    Return sEdition
                End If
            Next
        Next

        ' Any exception from the dialog or the trial file below ends in "None" at the Catch.
        Try

            'we have a valid serial number wasn't verified so default to trial
            Dim sUnlock As String = ""
            'show activation screen

            If ShowActivationScreen Then
                Try
                    Dim a As New Activate
                    ' Dialog errors are swallowed by the inner Catch, so the trial check still
                    ' runs.
                    If a.ShowDialog() = Windows.Forms.DialogResult.OK Then

                        ' Only the file with the empty suffix is rechecked after the dialog.
                        sSerialNumber = GetSerialNumber("")

                        For Each sUnlockCode As String In GetUnlockCode("")
                            If VerifyCode(sSerialNumber, sUnlockCode) = True Then
                                sEdition = GetEdition(sSerialNumber)

                                Return sEdition
                            End If
                        Next
                    End If
                Catch
                End Try
            End If

            'not activated, so check for trial license file
            Dim sTrialFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\WelvoVia Results\WelvoVia Dashboard"
            ' The common data folder is tried first; the System folder copy is used only when that
            ' file is missing.
            Dim sTrialFile As String = sTrialFolder & "\tldash.dat"
            If File.Exists(sTrialFile) = False Then
                Dim sTrialFolder2 As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
                sTrialFile = sTrialFolder2 & "\tldash.dat"
            End If
            If File.Exists(sTrialFile) Then

                Dim sr As New StreamReader(sTrialFile)
                ' Only the first line is read; it is passed through Encryption.Decrypt and parsed
                ' as a date.
                Dim sDate As String = sr.ReadLine()
                sr.Close()

                Logging.WriteToLog(String.Format("Trial License Found.  Date is {0}", Encryption.Decrypt(sDate, "")), Logging.DiagnosticLevel.InfoLog)

                Dim dDate As DateTime
                ' An unreadable date becomes DateTime.MinValue, which lands in the expired branch.
                If DateTime.TryParse(Encryption.Decrypt(sDate, ""), dDate) = False Then
                    dDate = DateTime.MinValue
                End If
                'just in case the trial file is deleted, they cannot turn computer dates back to get another trial period
                If dDate > Now.AddDays(+1) Then
                    If ShowMessages Then
                    End If

                    ' A start date more than a day in the future replaces the file with a fixed
                    ' early date and yields "None".
                    File.Delete(sTrialFile)
                    Dim sw As New StreamWriter(sTrialFile, False)
                    sw.WriteLine(Encryption.Encrypt(New DateTime(2000, 1, 1), "tldtrial"))
                    sw.Close()
                    sEdition = "None"
                    Return sEdition
                    'check for unexpired trial
                ElseIf dDate.AddDays(30) > Now Then
                    Try
                        If ShowMessages Then
                        End If
                        sEdition = "Manager"
                        Return sEdition
                    Catch
                    End Try
                Else
                    'Trial Expired
                    If ShowMessages Then
                    End If
                    sEdition = "None"
                    Return sEdition
                End If

            End If
        Catch ex As Exception
            sEdition = "None"
            Return sEdition
        End Try

        ' Reached when neither trial file exists.
        Return "None"

    End Function

    'returns the serial number for the registration file specified by altnumber
    'verifys that it is formatted correctly
    Friend Function GetSerialNumber(ByVal Alt As String) As String
        ' The folder is created even when only reading, so later writes find it.
        Dim sFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Dashboard"
        Dim sFile As String
        Dim sData As String
        Dim aData() As String
        Dim sr As StreamReader
        If Directory.Exists(sFolder) = False Then
            Directory.CreateDirectory(sFolder)
        End If
        ' Under the SYSTEM account Alt is ignored, so every alternate number reads the same
        ' DashReg.dat.
        If Environment.UserName <> "SYSTEM" Then
            sFile = sFolder & "\TLDReg" & Alt & ".dat"
        Else
            sFile = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\DashReg.dat"
        End If
        If File.Exists(sFile) Then
            sr = New StreamReader(sFile)
            sData = sr.ReadToEnd()
            sr.Close()
            ' The serial is the text before the first "*" in the whole file; "Xa-123*CODE" gives
            ' "Xa-123".
            aData = sData.Split(New Char() {"|"c})
            For Each sTemp As String In aData
                If sData.Contains("*") Then
                    Return sData.Substring(0, sData.IndexOf("*"))
                End If
            Next
        End If

        ' An empty string means no file or no "*", which GetEdition maps to "None".
        Return ""
    End Function

    'returns unlock codes from registration info specified by alternate number
    ''verifies that it is formatted correctly
    Private Function GetUnlockCode(ByVal Alt As String) As String()
        Dim sFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Dashboard"
        Dim sFile As String
        Dim sData As String
        Dim aData() As String
        Dim sr As StreamReader
        If Directory.Exists(sFolder) = False Then
            Directory.CreateDirectory(sFolder)
        End If
        If Environment.UserName <> "SYSTEM" Then
            sFile = sFolder & "\TLDReg" & Alt & ".dat"
        Else
            sFile = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\DashReg.dat"
        End If
        ' Returns an empty array when the file is missing, so the caller's inner loop does
        ' nothing.
        If File.Exists(sFile) Then
            sr = New StreamReader(sFile)
            sData = sr.ReadToEnd()
            sr.Close()
            Dim aResults As New ArrayList
            aData = sData.Split(New Char() {"|"c})
            Dim n As Integer = 0
            For Each sTemp As String In aData
                ' Only the first 11 "|"-separated pieces yield codes.
                If n <= 10 Then
                    If sData.Contains("*") Then
                        ' Each piece is cut at the offset of the first "*" in the whole file plus
                        ' one, so a piece shorter than that makes Substring throw.
                        aResults.Add(sTemp.Substring(sData.IndexOf("*") + 1))
                    End If
                End If
                n = n + 1

            Next
            Return CType(aResults.ToArray(GetType(String)), String())
        Else
            Return New String() {}
        End If

    End Function

    'returns number of days left in trial
    Public Function NumDaysLeftInTrial() As Integer

        ' Uses the same trial file lookup and date rules as VerifyActivation, returning whole days
        ' instead of an edition.
        Dim sTrialFolder As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\WelvoVia Results\WelvoVia Dashboard"
        Dim sTrialFile As String = sTrialFolder & "\tldash.dat"
        If File.Exists(sTrialFile) = False Then
            Dim sTrialFolder2 As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
            sTrialFile = sTrialFolder2 & "\tldash.dat"
        End If
        If File.Exists(sTrialFile) Then

            Dim sr As New StreamReader(sTrialFile)
            Dim sDate As String = sr.ReadLine()
            sr.Close()

            Dim dDate As DateTime
            If DateTime.TryParse(Encryption.Decrypt(sDate, ""), dDate) = False Then
                dDate = DateTime.MinValue
            End If
            'just in case the trial file is deleted, they cannot turn computer dates back to get another trial period
            If dDate > Now.AddDays(+1) Then

                ' A future-dated file is rewritten exactly as in VerifyActivation and reports no
                ' days left.
                File.Delete(sTrialFile)
                Dim sw As New StreamWriter(sTrialFile, False)
                sw.WriteLine(Encryption.Encrypt(New DateTime(2000, 1, 1), "tldtrial"))
                sw.Close()
                Return 0
                'check for unexpired trial
            ElseIf dDate.AddDays(30) > Now Then

                ' TimeSpan.Days truncates, so 14.5 days remaining reports 14.
                Return dDate.AddDays(30).Subtract(Now()).Days

            Else
                'Trial Expired
                Return 0

            End If

        End If

        Return 0

    End Function

    'returns true if a serial number is found 
    Public Function HasValidSN() As Boolean
        ' Checks only the file with the empty suffix and only the serial's edition letter, not its
        ' unlock code.
        If GetEdition(GetSerialNumber("")) = "None" Then
            Return False
        Else
            Return True
        End If

    End Function

    'returns edition for given serial number
    Friend Function GetEdition(ByVal SerialNumber As String) As String
        ' Needs at least two characters because the edition is read from Chars(1).
        If SerialNumber IsNot Nothing AndAlso SerialNumber.Length > 1 Then
            'welvovia results
            If SerialNumber = Encryption.Decrypt("ZIJKdglI3PSichsx4+wJ2A==", "welvovia2007") Then
                Return "WelvoVia Results"
            End If

            ' Second character selects the edition: "a" Manager, "b" Personal, "d" Admin, "e"
            ' Express, "i" Alerts, anything else "None".
            If SerialNumber.Chars(1) = "a"c Then
                Return "Manager"
            ElseIf SerialNumber.Chars(1) = "b"c Then
                Return "Personal"
            ElseIf SerialNumber.Chars(1) = "d"c Then
                Return "Admin"
                'refering to as express edtion which is control station so that we cannot change the name
            ElseIf SerialNumber.Chars(1) = "e"c Then
                Return "Express"
            ElseIf SerialNumber.Chars(1) = "i"c Then
                Return "Alerts"
            Else
                Return "None"
            End If
        End If
        Return "None"

    End Function

    'verifies that unlock and sn go together
    Friend Function VerifyCode(ByVal SN As String, ByVal UnLock As String) As Boolean
        Dim aSN() As String = Split(SN, "-")
        Dim b As Byte
        Dim c As Char

        ' Fewer than four dash parts goes straight to the nine-character scheme.
        If aSN.Length < 4 Then
            'try new algorhythm
            Return VerifyCodeNew(SN, UnLock)
        End If

        Dim sole As String = ""
        For Each a As String In aSN
            ' Each part needs a third character to inspect, so a shorter part fails the old scheme
            ' outright without trying the new one.
            If a.Length < 3 Then
                Return False
            End If
            ' A third character above code 60 (letters, not digits) picks the part's last
            ' character, otherwise its first: "12X4" picks "4", "AB3D" picks "A".
            If Asc(a.Chars(2)) > 60 Then
                b = CByte(a.Length - 1)
            Else
                b = CByte(0)
            End If

            ' The picked character is bumped by one code, with "9" wrapping to "0": "4" becomes
            ' "5", "A" becomes "B".
            If a.Chars(b) = "9" Then
                c = Chr(48)
            Else
                c = Chr(Asc(a.Chars(b)) + 1)
            End If

            sole = sole & c

        Next

        ' The host name must be at least two characters; its second-to-last character is used.
        Dim ab As Char = GetComputerName.Chars(GetComputerName.Length - 2)

        ' That character is bumped by one as well, with "Z" or "z" first replaced by "y" so both
        ' end as "z"; a host "PC-01" adds "1".
        sole = sole & Chr(Asc(IIf(ab = "Z" Or ab = "z", "y", ab)) + 1)

        ' Comparison ignores case, so "b5" matches "B5".
        If UCase(UnLock) = UCase(sole) Then
            Return True
        End If


        ' A mismatch under the old scheme still gets a chance under the nine-character scheme.
        Return VerifyCodeNew(SN, UnLock)

    End Function

    Private Function VerifyCodeNew(ByVal SN As String, ByVal UnLock As String) As Boolean
        ' Only nine-character serials are checked by this scheme; any other length fails.
        If SN.Length = 9 Then
            If UnLock = GetUnlockCodeNew(SN, GetComputerName()) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function GetComputerName() As String
        Return Dns.GetHostName()
    End Function


    Public Function GetUnlockCodeNew(ByVal SN As String, ByVal ComputerName As String) As String
        ' Sums the character codes of the nine-character serial, then appends "-" and the code of
        ' the host name's last character: "AAAAAAAAA" on a host ending in "X" gives "585-88".
        If SN.Length = 9 Then
            Dim lng As Long
            For i As Integer = 0 To SN.Length - 1
                Dim c As Char = SN(i)
                lng += Asc(c)
            Next
            Dim sole As String = CStr(lng)
            sole = sole & "-" & Asc(ComputerName.Substring(ComputerName.Length - 1))
            Return sole
        Else
            ' This marker string is returned for serials not nine characters long.
            Return "invalidsn"
        End If

    End Function
    'gets unlock code for the given serial number and computer name
    Public Function GetUnlockCode1(ByVal SN As String, ByVal ComputerName As String) As String
        ' Builds the same string VerifyCode compares against, for a supplied computer name; an
        ' empty string means the serial is not in the dash-separated format.
        Dim aSN() As String = Split(SN, "-")
        Dim b As Byte
        Dim c As Char

        If aSN.Length < 4 Then
            Return ""
        End If

        Dim sole As String = ""
        For Each a As String In aSN
            If a.Length < 3 Then
                Return ""
            End If
            If Asc(a.Chars(2)) > 60 Then
                b = CByte(a.Length - 1)
            Else
                b = CByte(0)
            End If

            If a.Chars(b) = "9" Then
                c = Chr(48)
            Else
                c = Chr(Asc(a.Chars(b)) + 1)
            End If

            sole = sole & c

        Next

        Dim ab As Char = ComputerName.Chars(ComputerName.Length - 2)

        sole = sole & Chr(Asc(IIf(ab = "Z" Or ab = "z", "y", ab)) + 1)

        Return sole

    End Function

    Public Sub New()
        ' Seeds the Visual Basic random number generator used by Rnd.
        Randomize()
    End Sub


#End Region

End Class
