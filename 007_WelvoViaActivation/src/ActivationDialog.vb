Imports System.IO

''' <summary>
''' The activation wizard that ActivationHelper shows when no stored serial number and unlock code
''' verify (modeled on the dashboard's Activate wizard). The serial number is sent to the activation
''' service, whose unlock code must pass the local check; otherwise the unlock code is typed in by
''' hand. A verified pair is appended to the activation file as "SN*Unlock"; the wizard then asks for
''' the user's details, prefilled from ContactInfo. Finish returns OK; Close leaves in trial mode.
''' Its layout is the dashboard's Activate wizard (Activate.Designer.vb of 002, built into this library).
''' </summary>
Friend Class ActivationDialog
    Inherits Activate

    Private ReadOnly Helper As ActivationHelper

    Public Sub New(ByVal Helper As ActivationHelper)
        Me.Helper = Helper
    End Sub

    ''' <summary>The product named in the wizard's texts.</summary>
    Public Property TLRProductName As String

    ''' <summary>The user's details that prefill the user information page.</summary>
    Public Property ContactInfo As ContactInfo

    Private Sub ChangeTab(ByVal NewIndex As Integer)
        Dim RegCode As String
        Dim Verified As Boolean

        Select Case TabControl1.SelectedTab.Name
            Case "tabSerialNumber"
                If txtSerialNumber.Text.Length > 0 Then
                    If My.Computer.Network.IsAvailable Then
                        Try
                            Dim Service As New wsActivation.Activation
                            Service.Proxy = System.Net.WebRequest.DefaultWebProxy
                            Service.Credentials = System.Net.CredentialCache.DefaultCredentials
                            ' The service returns an unlock code for this serial and host name; it
                            ' is saved only after it passes the local check below.
                            RegCode = Service.Activate(txtSerialNumber.Text, Net.Dns.GetHostName)

                            Verified = Helper.VerifyCode(txtSerialNumber.Text, RegCode)
                            If Verified AndAlso Helper.GetEdition(txtSerialNumber.Text) <> "None" Then
                                SetRegInfo(txtSerialNumber.Text, RegCode)
                                ' Online success goes on to the user information page.
                                TabControl1.SelectedIndex = 3
                            Else
                                MsgBox("Your serial number could not be validated by the activation service.  Please make sure you typed it in correctly.", MsgBoxStyle.Information)
                            End If
                            Exit Sub
                        Catch ex As Exception
                            ' After a failed call the wizard goes on to the manual unlock code page.
                            Log.WriteToLog(ex.ToString, Log.DiagnosticLevel.ErrorLog)
                            MsgBox("Unable to connect to activation service.  The next screen will allow you to activate manually.", MsgBoxStyle.Critical, "Activation")
                        End Try
                    End If
                Else
                    MsgBox("You must enter a serial number to proceed.")
                    Exit Sub
                End If
            Case "tabUnlockCode"
                If txtSN.Text.Length > 0 AndAlso txtUnlockCode.Text.Length > 0 Then
                    Verified = Helper.VerifyCode(txtSN.Text, txtUnlockCode.Text)
                    If Verified Then
                        If Helper.GetEdition(txtSN.Text) = "None" Then
                            MsgBox("Your serial number is invalid.  Please make sure you typed it in correctly.", MsgBoxStyle.Information)
                            Exit Sub
                        End If
                        SetRegInfo(txtSN.Text, txtUnlockCode.Text)
                        ' Manual activation ends on the finished page.
                        TabControl1.SelectedIndex = 4
                    Else
                        MsgBox("Your serial number and unlock code do not match.  Please make sure you typed it in correctly.", MsgBoxStyle.Information)
                    End If
                End If
                Exit Sub
            Case "tabUserInfo"
                Dim Service As New wsActivation.Activation
                ' A False result keeps the user on this page until the service accepts the details.
                If Not Service.Register1(txtSerialNumber.Text, txtCompany.Text, txtName.Text, txtAddress1.Text, txtAddress2.Text, txtCity.Text, txtState.Text, txtZip.Text, txtPhone.Text, txtEmail.Text) Then
                    MsgBox("Invalid entries.  Please make sure all fields are fully filled out.")
                    Exit Sub
                End If
        End Select

        TabControl1.SelectedIndex = NewIndex
    End Sub

    ''' <summary>
    ''' Appends "SN*Unlock" to the activation file that ActivationHelper reads:
    ''' %AppData%\WelvoVia Results\(product)\(activation file).dat, or the system folder's copy for
    ''' the SYSTEM user.
    ''' </summary>
    Private Sub SetRegInfo(ByVal SerialNumber As String, ByVal Unlock As String)
        Dim RegPathFile As String
        If Environment.UserName <> "SYSTEM" Then
            Dim folder As String = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\" & Helper.ProductName
            If Not Directory.Exists(folder) Then Directory.CreateDirectory(folder)
            RegPathFile = folder & "\" & Helper.ActivationFile & ".dat"
        Else
            RegPathFile = Environment.GetFolderPath(Environment.SpecialFolder.System) & "\" & Helper.ActivationFile & ".dat"
        End If

        Dim sw As StreamWriter
        If File.Exists(RegPathFile) Then
            sw = New StreamWriter(RegPathFile, True)
            sw.Write("|")
        Else
            sw = New StreamWriter(RegPathFile, False)
        End If
        sw.Write(SerialNumber & "*" & Unlock)
        sw.Close()
        Log.WriteToLog("Activation stored for " & Helper.ProductName, Log.DiagnosticLevel.InfoLog)
    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        If TabControl1.SelectedTab.Name = "tabUnlockCode" Then
            ' Refreshed on every visit, so Box A always matches the serial page.
            txtSN.Text = txtSerialNumber.Text
            txtComputerName.Text = Net.Dns.GetHostName
        End If

        btnNext.Enabled = True
        btnBack.Enabled = True
        btnOK.Enabled = False
        If TabControl1.SelectedIndex = 0 Or TabControl1.SelectedIndex = 4 Then btnBack.Enabled = False
        ' Only the last page enables Finish; every other page uses Next.
        If TabControl1.SelectedIndex = TabControl1.TabCount - 1 Then
            btnNext.Enabled = False
            btnOK.Enabled = True
        End If
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        ChangeTab(TabControl1.SelectedIndex + 1)
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Select Case TabControl1.SelectedTab.Name
            Case "tabSerialNumber"
                TabControl1.SelectedIndex = 0
            Case "tabUnlockCode", "tabUserInfo"
                TabControl1.SelectedIndex = 1
        End Select
    End Sub

    Private Sub btnManuallyActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnManuallyActivate.Click
        TabControl1.SelectedIndex = 2
    End Sub

    Private Sub ActivationDialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim product As String = If(String.IsNullOrEmpty(TLRProductName), Helper.ProductName, TLRProductName)
        Me.Text = product & " Activation"
        Me.Title = product & " Activation"
        Me.lblWelcome.Text = "Welcome to the " & product & " Activation Wizard.  Activation allows " & Constants.COMPANYNAME & " to keep tabs on our product in an effort to reduce software piracy." & vbNewLine & vbNewLine & "You should have received a serial number via email when you purchased this software.  This wizard will walk you through the steps required for you to get your product activated." & vbNewLine & vbNewLine & "If you have not yet purchased this software, then you may use this software in Trial Mode for a certain amount of time."
        Me.lblTrial.Text = "You have " & Helper.NumDaysLeftInTrial & " days left in your trial."
        TabControl1_SelectedIndexChanged(Me, EventArgs.Empty)

        If ContactInfo IsNot Nothing Then
            txtCompany.Text = ContactInfo.Company
            txtName.Text = ContactInfo.Name
            txtAddress1.Text = ContactInfo.Address1
            txtAddress2.Text = ContactInfo.Address2
            txtCity.Text = ContactInfo.City
            txtState.Text = ContactInfo.State
            txtZip.Text = ContactInfo.Zip
            txtPhone.Text = ContactInfo.Phone
            txtEmail.Text = ContactInfo.Email
        End If
    End Sub

    Private Sub txtSerialNumber_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtSerialNumber.Leave
        txtSerialNumber.Text = LCase(txtSerialNumber.Text)
    End Sub

    ''' <summary>Opens the web page that gives the unlock code for the serial number and computer name.</summary>
    Private Sub lnkActivate_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkActivate.LinkClicked
        Process.Start("https://store.example/ProductActivation/Default.aspx?SN=" & Uri.EscapeDataString(txtSN.Text) & "&CN=" & Uri.EscapeDataString(txtComputerName.Text))
    End Sub

End Class
