''' <summary>
''' Runs a tabbed activation wizard. The Next button goes through ChangeTab, which checks the
''' current tab before moving on, while Back and the manual-activation button jump to fixed tab
''' indexes. Online activation sends the serial and host name to a web service, checks the returned
''' code locally with VerifyCode and GetEdition, and then stores the pair through SetRegInfo; the
''' manual path checks a typed unlock code the same way. The tab-change handler copies the serial
''' and host name into the manual tab and sets which buttons are enabled. Tab indexes 0 to 4 are
''' hard-coded throughout, so the designer's tab order must match them.
''' </summary>
Public Class Activate

    ''' <summary>
    ''' NewIndex is applied only when the current tab's checks fall through to the end. Every
    ''' validation failure and both successful activations leave with Exit Sub and pick their own
    ''' target tab instead.
    ''' </summary>
    Private Sub ChangeTab(ByVal NewIndex As Integer)
        Dim RegCode As String
        Dim Verified As Boolean


        Select Case TabControl1.SelectedTab.Name
            Case "tabSerialNumber"
                If txtSerialNumber.Text.Length > 0 Then
                    ' When no network is available, no message is shown and control reaches the
                    ' final assignment, so Next moves on to the following tab, the manual unlock
                    ' tab.
                    If My.Computer.Network.IsAvailable Then
                        Try
                            Dim StrongName As New WelvoVia.wsActivation.Activation
                            ' Uses the system's default proxy and the current user's credentials,
                            ' so the web call can pass through an authenticating proxy.
                            StrongName.Proxy = System.Net.WebRequest.DefaultWebProxy
                            StrongName.Credentials = System.Net.CredentialCache.DefaultCredentials
                            RegCode = StrongName.Activate(txtSerialNumber.Text, Net.Dns.GetHostName)

                            Dim Activate1 As New Activation

                            'Verify Code locally
                            Verified = Activate1.VerifyCode(txtSerialNumber.Text, RegCode)
                            If Verified Then

                                Dim strEdition As String = Activate1.GetEdition(txtSerialNumber.Text)

                                ' Even when the code matches, an edition of "None" stops here,
                                ' before anything is written to disk.
                                If strEdition = "None" Then
                                    MsgBox("Your serial number could not be validated by the activation service.  Please make sure you typed it in correctly.", MsgBoxStyle.Information)
                                    Exit Sub
                                End If

                                SetRegInfo(txtSerialNumber.Text, RegCode)

                                ' Jumps to tab 3 instead of NewIndex, which would be the manual
                                ' unlock tab (2).
                                TabControl1.SelectedIndex = 3
                            Else
                                MsgBox("Your serial number could not be validated by the activation service.  Please make sure you typed it in correctly.", MsgBoxStyle.Information)
                            End If
                            ' Both verification outcomes exit, so a rejected serial keeps the user
                            ' on this tab. Only an exception falls through.
                            Exit Sub
                        Catch ex As Exception
                            ' The Catch block does not exit, so control reaches the final
                            ' SelectedIndex assignment and opens the manual tab, as the message
                            ' promises.
                            MsgBox("Unable to connect to activation service.  The next screen will allow you to activate manually.", MsgBoxStyle.Critical, "Activation")
                        End Try


                    End If
                Else
                    MsgBox("You must enter a serial number to proceed.")
                    Exit Sub
                End If
            Case "tabUnlockCode"
                ' An empty serial on the manual tab leaves silently and keeps the current tab.
                If txtSN.Text.Length > 0 Then
                    If txtUnlockCode.Text.Length > 0 Then
                        Dim Activate1 As New Activation
                        Verified = Activate1.VerifyCode(txtSN.Text, txtUnlockCode.Text)
                        If Verified Then
                            Dim strEdition As String = Activate1.GetEdition(txtSN.Text)

                            If strEdition = "None" Then
                                MsgBox("Your serial number is invalid.  Please make sure you typed it in correctly.", MsgBoxStyle.Information)
                                Exit Sub
                            End If

                            SetRegInfo(txtSN.Text, txtUnlockCode.Text)

                            ' Success lands on tab 4, where the change handler disables Back so
                            ' the user cannot return.
                            TabControl1.SelectedIndex = 4
                            Exit Sub
                        Else
                            MsgBox("Your serial number and unlock code do not match.  Please make sure you typed it in correctly.", MsgBoxStyle.Information)
                            Exit Sub
                        End If
                    End If
                Else
                    Exit Sub
                End If
            Case "tabUserInfo"

                Dim wsActivation As New WelvoVia.wsActivation.Activation
                ' Sends the serial from the first tab, not txtSN, together with the contact
                ' fields. A False result keeps the user on this tab.
                If Not wsActivation.Register1(txtSerialNumber.Text, txtCompany.Text, txtName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtZip.Text, txtPhone.Text, txtEmail.Text) Then
                    MsgBox("Invalid entries.  Please make sure all fields are fully filled out.")
                    Exit Sub
                End If

            Case "tabFinished"

        End Select

        TabControl1.SelectedIndex = NewIndex

    End Sub

    ''' <summary>
    ''' Writes "serial*unlock" to a data file under the user's application data folder, then writes
    ''' the same text to a second file in the system folder.
    ''' </summary>
    Private Sub SetRegInfo(ByVal SerialNumber As String, ByVal Unlock As String)
        Dim strRegPath As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results"
        If Not System.IO.Directory.Exists(strRegPath) Then System.IO.Directory.CreateDirectory(strRegPath)
        Dim RegPathFile As String = strRegPath & "\TLDReg.dat"
        Dim sw As System.IO.StreamWriter

        ' An existing file is appended to, with "|" written first, so repeated activations build
        ' up as "a*1|b*2". A new file starts with no separator.
        If System.IO.File.Exists(RegPathFile) Then
            sw = New System.IO.StreamWriter(RegPathFile, True)
            sw.Write("|")
        Else
            sw = New System.IO.StreamWriter(RegPathFile, False)
        End If

        sw.Write(SerialNumber & "*" & Unlock)
        sw.Close()

        Try
            ' This copy is overwritten each time. A failure here, such as having no write access
            ' to the system folder, is only logged, so the activation still stands.
            sw = New System.IO.StreamWriter(Environment.GetFolderPath(Environment.SpecialFolder.System) & "\DashReg.dat", False)
            sw.Write(SerialNumber & "*" & Unlock)
            sw.Close()
        Catch ex As Exception
            Logging.WriteToLog("There was a problem registering.  Your product was still registered, howver you may experience an issue integrating with WelvoVia Alerts.", Logging.DiagnosticLevel.InfoLog)
        End Try


    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged

        Select Case TabControl1.SelectedTab.Name
            Case "tabSerialNumber"
            Case "tabUnlockCode"
                ' Refilled every time the manual tab is shown, so a serial typed on the first tab
                ' carries over. The computer name is shown for the user to quote.
                txtSN.Text = txtSerialNumber.Text
                txtComputerName.Text = Net.Dns.GetHostName
            Case "tabUserInfo"
            Case "tabFinished"
        End Select

        btnNext.Enabled = True
        btnBack.Enabled = True
        btnOK.Enabled = False
        ' Back is disabled on the first tab and on tab 4, the end of the manual path.
        If TabControl1.SelectedIndex = 0 Or TabControl1.SelectedIndex = 4 Then btnBack.Enabled = False
        ' Only the last tab offers OK in place of Next.
        If TabControl1.SelectedIndex = TabControl1.TabCount - 1 Then
            btnNext.Enabled = False
            btnOK.Enabled = True
        End If

    End Sub

    Private Sub TabControl1_TabIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.TabIndexChanged

    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        ' Next never changes the tab directly. ChangeTab decides whether and where to move.
        Call ChangeTab(TabControl1.SelectedIndex + 1)

    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click

        ' Back uses fixed targets by tab name: both the unlock and user-info tabs return to index
        ' 1, and the finished tab does nothing.
        Select Case TabControl1.SelectedTab.Name
            Case "tabSerialNumber"
                TabControl1.SelectedIndex = 0
            Case "tabUnlockCode"
                TabControl1.SelectedIndex = 1
            Case "tabUserInfo"
                TabControl1.SelectedIndex = 1
            Case "tabFinished"
        End Select

    End Sub

    Private Sub btnManuallyActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManuallyActivate.Click
        ' Skips the online attempt and goes straight to the manual unlock tab.
        TabControl1.SelectedIndex = 2
    End Sub

    Private Sub Activate_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.lblWelcome.Text = "Welcome to the WelvoVia Activation Wizard.  Activation allows WelvoVia Results to keep tabs on our product in an effort to reduce software piracy." & vbNewLine & vbNewLine & "You should have received a serial number via email when you purchased this software.  This wizard will walk you through the steps required for you to get your product activated." & vbNewLine & vbNewLine & "If you have not yet purchased this software, then you may use this software in Trial Mode for a certain amount of time."
        Dim Activation As New Activation
        ' Creates a new Activation each time only to read the remaining trial days.
        Me.lblTrial.Text = "You have " & Activation.NumDaysLeftInTrial & " days left in your trial."

    End Sub

    Private Sub txtSerialNumber_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNumber.Leave

        ' Lowercases the serial when the box loses focus, so every later step sees it in
        ' lowercase.
        txtSerialNumber.Text = LCase(txtSerialNumber.Text)

    End Sub

    Private Sub lnkActivate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkActivate.LinkClicked

        Dim Address, ComputerName, SerialNumber As String

        Address = "https://store.example/ProductActivation/Default.aspx?"

        SerialNumber = "&SN=" & txtSerialNumber.Text
        ComputerName = "&CN=" & txtComputerName.Text

        ' Opens the default browser at the web activation page, passing the serial and computer
        ' name among the query values. Some values are random: Int(Rnd() * 100000) gives 0 to
        ' 99999. Chr(Int(Rnd() * 20) + 66) gives codes 66 to 85, which are "B" to "U". The number
        ' after "&Code" also varies, so that parameter's name changes on each click.
        System.Diagnostics.Process.Start(Address & "SND1=" & Int(Rnd() * 100000) & "&Code" & Int(Rnd() * 1000) & "=" & Chr(Int(Rnd() * 20) + 66) & "&C5423=dfsaiun5mzvxkjhuyhufads5fjkvczxjk3vhiuasdyfoqahf2kdjvncz1kxjvhoidushfaisf7nhdkj9vhciux0yifh8adknfd0lkvjh3211uvhoi" & SerialNumber & "&Xero=f89dsyuvosdifh98eawyr52qnsae87sdyfwujrhbf87sdghd7r8732fiudhs8fseaifbd7zdhkfhdscvz" & ComputerName & "&Unlock=f8dsvox8yv90s8yveweonv86yv9auh23ljqrnl43knjrwefsdv8uds09v8jhaf3naklnfdkivhsd978787u")

    End Sub


End Class
