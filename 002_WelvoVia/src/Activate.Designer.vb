<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Activate
    Inherits BaseDialog

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tabWelcome = New System.Windows.Forms.TabPage
        Me.Label24 = New System.Windows.Forms.Label
        Me.lblTrial = New System.Windows.Forms.Label
        Me.lblWelcome = New System.Windows.Forms.Label
        Me.tabSerialNumber = New System.Windows.Forms.TabPage
        Me.btnManuallyActivate = New System.Windows.Forms.Button
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.txtSerialNumber = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.tabUnlockCode = New System.Windows.Forms.TabPage
        Me.Label23 = New System.Windows.Forms.Label
        Me.lnkActivate = New System.Windows.Forms.LinkLabel
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtComputerName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.txtSN = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.txtUnlockCode = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.tabUserInfo = New System.Windows.Forms.TabPage
        Me.txtName = New System.Windows.Forms.TextBox
        Me.txtCompany = New System.Windows.Forms.TextBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.txtEmail = New System.Windows.Forms.TextBox
        Me.txtPhone = New System.Windows.Forms.TextBox
        Me.txtZip = New System.Windows.Forms.TextBox
        Me.txtState = New System.Windows.Forms.TextBox
        Me.txtCity = New System.Windows.Forms.TextBox
        Me.txtAddress2 = New System.Windows.Forms.TextBox
        Me.txtAddress1 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.tabFinished = New System.Windows.Forms.TabPage
        Me.Label19 = New System.Windows.Forms.Label
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.tabWelcome.SuspendLayout()
        Me.tabSerialNumber.SuspendLayout()
        Me.tabUnlockCode.SuspendLayout()
        Me.tabUserInfo.SuspendLayout()
        Me.tabFinished.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.Panel2.Controls.Add(Me.btnBack)
        Me.Panel2.Controls.Add(Me.btnNext)
        Me.Panel2.Location = New System.Drawing.Point(0, 321)
        Me.Panel2.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnNext, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnBack, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Panel2.Controls.SetChildIndex(Me.GroupBox1, 0)
        '
        'btnOK
        '
        Me.btnOK.Enabled = False
        Me.btnOK.Location = New System.Drawing.Point(508, 6)
        Me.btnOK.Text = "Finish"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(265, 6)
        Me.btnCancel.Text = "Close"
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.pnlMain.Controls.Add(Me.TabControl1)
        Me.pnlMain.Size = New System.Drawing.Size(586, 265)
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tabWelcome)
        Me.TabControl1.Controls.Add(Me.tabSerialNumber)
        Me.TabControl1.Controls.Add(Me.tabUnlockCode)
        Me.TabControl1.Controls.Add(Me.tabUserInfo)
        Me.TabControl1.Controls.Add(Me.tabFinished)
        Me.TabControl1.Location = New System.Drawing.Point(-1, -21)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(598, 280)
        Me.TabControl1.TabIndex = 0
        '
        'tabWelcome
        '
        Me.tabWelcome.BackgroundImage = My.Resources.Resources.Background
        Me.tabWelcome.Controls.Add(Me.Label24)
        Me.tabWelcome.Controls.Add(Me.lblTrial)
        Me.tabWelcome.Controls.Add(Me.lblWelcome)
        Me.tabWelcome.Location = New System.Drawing.Point(4, 22)
        Me.tabWelcome.Name = "tabWelcome"
        Me.tabWelcome.Padding = New System.Windows.Forms.Padding(3)
        Me.tabWelcome.Size = New System.Drawing.Size(590, 254)
        Me.tabWelcome.TabIndex = 0
        Me.tabWelcome.Text = "Welcome"
        Me.tabWelcome.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.BackColor = System.Drawing.Color.Transparent
        Me.Label24.Location = New System.Drawing.Point(181, 229)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(156, 13)
        Me.Label24.TabIndex = 3
        Me.Label24.Text = "Click Close to run in Trial Mode."
        '
        'lblTrial
        '
        Me.lblTrial.AutoSize = True
        Me.lblTrial.BackColor = System.Drawing.Color.Transparent
        Me.lblTrial.Location = New System.Drawing.Point(20, 154)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(110, 13)
        Me.lblTrial.TabIndex = 1
        Me.lblTrial.Text = "Trial has xxx days left."
        '
        'lblWelcome
        '
        Me.lblWelcome.BackColor = System.Drawing.Color.Transparent
        Me.lblWelcome.Location = New System.Drawing.Point(17, 19)
        Me.lblWelcome.Name = "lblWelcome"
        Me.lblWelcome.Size = New System.Drawing.Size(537, 122)
        Me.lblWelcome.TabIndex = 0
        Me.lblWelcome.Text = "Label19"
        '
        'tabSerialNumber
        '
        Me.tabSerialNumber.BackgroundImage = My.Resources.Resources.Background
        Me.tabSerialNumber.Controls.Add(Me.btnManuallyActivate)
        Me.tabSerialNumber.Controls.Add(Me.Label21)
        Me.tabSerialNumber.Controls.Add(Me.Label20)
        Me.tabSerialNumber.Controls.Add(Me.txtSerialNumber)
        Me.tabSerialNumber.Controls.Add(Me.Label1)
        Me.tabSerialNumber.Location = New System.Drawing.Point(4, 22)
        Me.tabSerialNumber.Name = "tabSerialNumber"
        Me.tabSerialNumber.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSerialNumber.Size = New System.Drawing.Size(590, 254)
        Me.tabSerialNumber.TabIndex = 1
        Me.tabSerialNumber.Text = "Serial Number"
        Me.tabSerialNumber.UseVisualStyleBackColor = True
        '
        'btnManuallyActivate
        '
        Me.btnManuallyActivate.BackColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.btnManuallyActivate.Location = New System.Drawing.Point(12, 201)
        Me.btnManuallyActivate.Name = "btnManuallyActivate"
        Me.btnManuallyActivate.Size = New System.Drawing.Size(104, 23)
        Me.btnManuallyActivate.TabIndex = 2
        Me.btnManuallyActivate.Text = "Activate Manually"
        Me.btnManuallyActivate.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Location = New System.Drawing.Point(-2, 184)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(429, 28)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "If you do not want to activate over the internet, click on the Activate Manually " & _
            "button.  Otherwise, click Next to continue."
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(8, 48)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(276, 24)
        Me.Label20.TabIndex = 3
        Me.Label20.Text = "Type your serial number below."
        '
        'txtSerialNumber
        '
        Me.txtSerialNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSerialNumber.Location = New System.Drawing.Point(123, 94)
        Me.txtSerialNumber.Name = "txtSerialNumber"
        Me.txtSerialNumber.Size = New System.Drawing.Size(443, 26)
        Me.txtSerialNumber.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 97)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 20)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Serial Number"
        '
        'tabUnlockCode
        '
        Me.tabUnlockCode.BackgroundImage = My.Resources.Resources.Background
        Me.tabUnlockCode.Controls.Add(Me.Label23)
        Me.tabUnlockCode.Controls.Add(Me.lnkActivate)
        Me.tabUnlockCode.Controls.Add(Me.Label22)
        Me.tabUnlockCode.Controls.Add(Me.Label7)
        Me.tabUnlockCode.Controls.Add(Me.txtComputerName)
        Me.tabUnlockCode.Controls.Add(Me.Label4)
        Me.tabUnlockCode.Controls.Add(Me.Label3)
        Me.tabUnlockCode.Controls.Add(Me.Label9)
        Me.tabUnlockCode.Controls.Add(Me.txtSN)
        Me.tabUnlockCode.Controls.Add(Me.Label8)
        Me.tabUnlockCode.Controls.Add(Me.txtUnlockCode)
        Me.tabUnlockCode.Controls.Add(Me.Label6)
        Me.tabUnlockCode.Controls.Add(Me.Label5)
        Me.tabUnlockCode.Controls.Add(Me.Label2)
        Me.tabUnlockCode.Location = New System.Drawing.Point(4, 22)
        Me.tabUnlockCode.Name = "tabUnlockCode"
        Me.tabUnlockCode.Size = New System.Drawing.Size(590, 254)
        Me.tabUnlockCode.TabIndex = 2
        Me.tabUnlockCode.Text = "Unlock Code"
        Me.tabUnlockCode.UseVisualStyleBackColor = True
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.Color.Transparent
        Me.Label23.Location = New System.Drawing.Point(85, 140)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(446, 27)
        Me.Label23.TabIndex = 20
        Me.Label23.Text = "to get your unlock code by going to our webpage.  If you do not have internet acc" & _
            "ess, you can call WelvoVia Results at 1-800-555-0100."
        '
        'lnkActivate
        '
        Me.lnkActivate.AutoSize = True
        Me.lnkActivate.BackColor = System.Drawing.Color.Transparent
        Me.lnkActivate.Location = New System.Drawing.Point(56, 140)
        Me.lnkActivate.Name = "lnkActivate"
        Me.lnkActivate.Size = New System.Drawing.Size(28, 13)
        Me.lnkActivate.TabIndex = 19
        Me.lnkActivate.TabStop = True
        Me.lnkActivate.Text = "here"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.Color.Transparent
        Me.Label22.Location = New System.Drawing.Point(312, 109)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(83, 13)
        Me.Label22.TabIndex = 18
        Me.Label22.Text = "(Case Sensitive)"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(43, 110)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(41, 13)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "(Box B)"
        '
        'txtComputerName
        '
        Me.txtComputerName.Location = New System.Drawing.Point(88, 107)
        Me.txtComputerName.Name = "txtComputerName"
        Me.txtComputerName.ReadOnly = True
        Me.txtComputerName.Size = New System.Drawing.Size(220, 20)
        Me.txtComputerName.TabIndex = 15
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(14, 89)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(246, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "2.  You may be asked for the text in the box below."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(14, 140)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "3.  Click"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(43, 191)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 13)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "(Box C)"
        '
        'txtSN
        '
        Me.txtSN.Location = New System.Drawing.Point(88, 62)
        Me.txtSN.Name = "txtSN"
        Me.txtSN.ReadOnly = True
        Me.txtSN.Size = New System.Drawing.Size(362, 20)
        Me.txtSN.TabIndex = 1
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(14, 46)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(533, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "1.  Verify that your serial number was typed in correctly.  If it was not, please " & _
            "click the Back button and try again."
        '
        'txtUnlockCode
        '
        Me.txtUnlockCode.Location = New System.Drawing.Point(88, 188)
        Me.txtUnlockCode.Name = "txtUnlockCode"
        Me.txtUnlockCode.Size = New System.Drawing.Size(220, 20)
        Me.txtUnlockCode.TabIndex = 0
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(43, 65)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(41, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "(Box A)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(14, 171)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(306, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "4.  Type the unlock code that you are given into the box below."
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(14, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(446, 34)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "A connection could not be made to the activation service over the internet.  If yo" & _
            "u would like to try again, click the Back button.  Otherwise, follow the steps b" & _
            "elow."
        '
        'tabUserInfo
        '
        Me.tabUserInfo.BackgroundImage = My.Resources.Resources.Background
        Me.tabUserInfo.Controls.Add(Me.txtName)
        Me.tabUserInfo.Controls.Add(Me.txtCompany)
        Me.tabUserInfo.Controls.Add(Me.Label10)
        Me.tabUserInfo.Controls.Add(Me.txtEmail)
        Me.tabUserInfo.Controls.Add(Me.txtPhone)
        Me.tabUserInfo.Controls.Add(Me.txtZip)
        Me.tabUserInfo.Controls.Add(Me.txtState)
        Me.tabUserInfo.Controls.Add(Me.txtCity)
        Me.tabUserInfo.Controls.Add(Me.txtAddress2)
        Me.tabUserInfo.Controls.Add(Me.txtAddress1)
        Me.tabUserInfo.Controls.Add(Me.Label11)
        Me.tabUserInfo.Controls.Add(Me.Label12)
        Me.tabUserInfo.Controls.Add(Me.Label13)
        Me.tabUserInfo.Controls.Add(Me.Label14)
        Me.tabUserInfo.Controls.Add(Me.Label15)
        Me.tabUserInfo.Controls.Add(Me.Label16)
        Me.tabUserInfo.Controls.Add(Me.Label17)
        Me.tabUserInfo.Controls.Add(Me.Label18)
        Me.tabUserInfo.Location = New System.Drawing.Point(4, 22)
        Me.tabUserInfo.Name = "tabUserInfo"
        Me.tabUserInfo.Size = New System.Drawing.Size(590, 254)
        Me.tabUserInfo.TabIndex = 4
        Me.tabUserInfo.Text = "User Information"
        Me.tabUserInfo.UseVisualStyleBackColor = True
        '
        'txtName
        '
        Me.txtName.Location = New System.Drawing.Point(93, 33)
        Me.txtName.MaxLength = 20
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(192, 20)
        Me.txtName.TabIndex = 36
        '
        'txtCompany
        '
        Me.txtCompany.Location = New System.Drawing.Point(93, 9)
        Me.txtCompany.MaxLength = 40
        Me.txtCompany.Name = "txtCompany"
        Me.txtCompany.Size = New System.Drawing.Size(192, 20)
        Me.txtCompany.TabIndex = 35
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(5, 33)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 23)
        Me.Label10.TabIndex = 52
        Me.Label10.Text = "Name"
        '
        'txtEmail
        '
        Me.txtEmail.Location = New System.Drawing.Point(93, 201)
        Me.txtEmail.MaxLength = 50
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(192, 20)
        Me.txtEmail.TabIndex = 43
        '
        'txtPhone
        '
        Me.txtPhone.Location = New System.Drawing.Point(93, 177)
        Me.txtPhone.MaxLength = 15
        Me.txtPhone.Name = "txtPhone"
        Me.txtPhone.Size = New System.Drawing.Size(192, 20)
        Me.txtPhone.TabIndex = 42
        '
        'txtZip
        '
        Me.txtZip.Location = New System.Drawing.Point(93, 153)
        Me.txtZip.MaxLength = 10
        Me.txtZip.Name = "txtZip"
        Me.txtZip.Size = New System.Drawing.Size(96, 20)
        Me.txtZip.TabIndex = 41
        '
        'txtState
        '
        Me.txtState.Location = New System.Drawing.Point(93, 129)
        Me.txtState.MaxLength = 20
        Me.txtState.Name = "txtState"
        Me.txtState.Size = New System.Drawing.Size(96, 20)
        Me.txtState.TabIndex = 40
        '
        'txtCity
        '
        Me.txtCity.Location = New System.Drawing.Point(93, 105)
        Me.txtCity.MaxLength = 50
        Me.txtCity.Name = "txtCity"
        Me.txtCity.Size = New System.Drawing.Size(192, 20)
        Me.txtCity.TabIndex = 39
        '
        'txtAddress2
        '
        Me.txtAddress2.Location = New System.Drawing.Point(93, 81)
        Me.txtAddress2.MaxLength = 50
        Me.txtAddress2.Name = "txtAddress2"
        Me.txtAddress2.Size = New System.Drawing.Size(192, 20)
        Me.txtAddress2.TabIndex = 38
        '
        'txtAddress1
        '
        Me.txtAddress1.Location = New System.Drawing.Point(93, 57)
        Me.txtAddress1.MaxLength = 50
        Me.txtAddress1.Name = "txtAddress1"
        Me.txtAddress1.Size = New System.Drawing.Size(192, 20)
        Me.txtAddress1.TabIndex = 37
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(5, 177)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(100, 23)
        Me.Label11.TabIndex = 51
        Me.Label11.Text = "Phone"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(5, 201)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 23)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "Email Address"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(5, 153)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 23)
        Me.Label13.TabIndex = 49
        Me.Label13.Text = "Zip"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(5, 129)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(100, 23)
        Me.Label14.TabIndex = 48
        Me.Label14.Text = "State"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(5, 105)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 23)
        Me.Label15.TabIndex = 47
        Me.Label15.Text = "City"
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(5, 81)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 23)
        Me.Label16.TabIndex = 46
        Me.Label16.Text = "Address 2"
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(5, 57)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(100, 23)
        Me.Label17.TabIndex = 45
        Me.Label17.Text = "Address 1"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(5, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(100, 23)
        Me.Label18.TabIndex = 44
        Me.Label18.Text = "Company Name"
        '
        'tabFinished
        '
        Me.tabFinished.BackgroundImage = My.Resources.Resources.Background
        Me.tabFinished.Controls.Add(Me.Label19)
        Me.tabFinished.Location = New System.Drawing.Point(4, 22)
        Me.tabFinished.Name = "tabFinished"
        Me.tabFinished.Size = New System.Drawing.Size(590, 254)
        Me.tabFinished.TabIndex = 3
        Me.tabFinished.Text = "Finished"
        Me.tabFinished.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(72, 88)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(459, 40)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Congratulations!  You have successfully activated." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "You will need to restart ACT! be" & _
            "fore you can use the dashboard."
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnBack
        '
        Me.btnBack.Enabled = False
        Me.btnBack.Location = New System.Drawing.Point(346, 6)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(75, 23)
        Me.btnBack.TabIndex = 3
        Me.btnBack.Text = "<< Back"
        Me.btnBack.UseVisualStyleBackColor = False
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(427, 6)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(75, 23)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "Next >>"
        Me.btnNext.UseVisualStyleBackColor = False
        '
        'Activate
        '
        Me.ClientSize = New System.Drawing.Size(586, 353)
        Me.Name = "Activate"
        Me.ShowInTaskbar = True
        Me.Text = "WelvoVia Activation"
        Me.Title = "WelvoVia Activation"
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.tabWelcome.ResumeLayout(False)
        Me.tabWelcome.PerformLayout()
        Me.tabSerialNumber.ResumeLayout(False)
        Me.tabSerialNumber.PerformLayout()
        Me.tabUnlockCode.ResumeLayout(False)
        Me.tabUnlockCode.PerformLayout()
        Me.tabUserInfo.ResumeLayout(False)
        Me.tabUserInfo.PerformLayout()
        Me.tabFinished.ResumeLayout(False)
        Me.tabFinished.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tabWelcome As System.Windows.Forms.TabPage
    Friend WithEvents tabSerialNumber As System.Windows.Forms.TabPage
    Friend WithEvents tabUnlockCode As System.Windows.Forms.TabPage
    Friend WithEvents tabFinished As System.Windows.Forms.TabPage
    Friend WithEvents txtSerialNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents tabUserInfo As System.Windows.Forms.TabPage
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUnlockCode As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtSN As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnManuallyActivate As System.Windows.Forms.Button
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents txtCompany As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents txtPhone As System.Windows.Forms.TextBox
    Friend WithEvents txtZip As System.Windows.Forms.TextBox
    Friend WithEvents txtState As System.Windows.Forms.TextBox
    Friend WithEvents txtCity As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress2 As System.Windows.Forms.TextBox
    Friend WithEvents txtAddress1 As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents lnkActivate As System.Windows.Forms.LinkLabel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtComputerName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
End Class
