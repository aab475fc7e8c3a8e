<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ActivityListPreferences
    Inherits BaseComponentProperties

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cblActivityTypes As WelvoVia.CheckBoxList
    Friend WithEvents cblPriority As WelvoVia.CheckBoxList
    Friend WithEvents dfFrom As WelvoVia.DateField
    Friend WithEvents dfTo As WelvoVia.DateField
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optUnCleared As System.Windows.Forms.RadioButton
    Friend WithEvents optCleared As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optBoth As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowForAllContacts As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtRegardings As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cblActivityTypes = New WelvoVia.CheckBoxList
        Me.cblPriority = New WelvoVia.CheckBoxList
        Me.dfFrom = New WelvoVia.DateField
        Me.dfTo = New WelvoVia.DateField
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.optBoth = New System.Windows.Forms.RadioButton
        Me.optUnCleared = New System.Windows.Forms.RadioButton
        Me.optCleared = New System.Windows.Forms.RadioButton
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtRegardings = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.chkShowForAllContacts = New System.Windows.Forms.CheckBox
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 313)
        Me.Panel2.Size = New System.Drawing.Size(584, 32)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.chkShowForAllContacts)
        Me.pnlMain.Controls.Add(Me.Label2)
        Me.pnlMain.Controls.Add(Me.txtRegardings)
        Me.pnlMain.Controls.Add(Me.Label1)
        Me.pnlMain.Controls.Add(Me.GroupBox3)
        Me.pnlMain.Controls.Add(Me.dfTo)
        Me.pnlMain.Controls.Add(Me.dfFrom)
        Me.pnlMain.Controls.Add(Me.cblPriority)
        Me.pnlMain.Controls.Add(Me.cblActivityTypes)
        Me.pnlMain.Size = New System.Drawing.Size(584, 257)
        '
        'cblActivityTypes
        '
        Me.cblActivityTypes.CheckOnClick = True
        Me.cblActivityTypes.Location = New System.Drawing.Point(248, 8)
        Me.cblActivityTypes.Name = "cblActivityTypes"
        Me.cblActivityTypes.ShowBottomButtons = True
        Me.cblActivityTypes.ShowTitle = True
        Me.cblActivityTypes.Size = New System.Drawing.Size(160, 208)
        Me.cblActivityTypes.Sort = False
        Me.cblActivityTypes.TabIndex = 29
        Me.cblActivityTypes.Title = "Activity Types"
        Me.cblActivityTypes.TitleBorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cblActivityTypes.TitleTextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cblPriority
        '
        Me.cblPriority.CheckOnClick = True
        Me.cblPriority.Location = New System.Drawing.Point(408, 8)
        Me.cblPriority.Name = "cblPriority"
        Me.cblPriority.ShowBottomButtons = True
        Me.cblPriority.ShowTitle = True
        Me.cblPriority.Size = New System.Drawing.Size(160, 208)
        Me.cblPriority.Sort = False
        Me.cblPriority.TabIndex = 30
        Me.cblPriority.Title = "Priority"
        Me.cblPriority.TitleBorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.cblPriority.TitleTextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dfFrom
        '
        Me.dfFrom.Location = New System.Drawing.Point(8, 8)
        Me.dfFrom.Name = "dfFrom"
        Me.dfFrom.Size = New System.Drawing.Size(216, 24)
        Me.dfFrom.TabIndex = 31
        Me.dfFrom.Title = "From"
        '
        'dfTo
        '
        Me.dfTo.Location = New System.Drawing.Point(8, 32)
        Me.dfTo.Name = "dfTo"
        Me.dfTo.Size = New System.Drawing.Size(216, 24)
        Me.dfTo.TabIndex = 32
        Me.dfTo.Title = "To"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optBoth)
        Me.GroupBox3.Controls.Add(Me.optUnCleared)
        Me.GroupBox3.Controls.Add(Me.optCleared)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 54)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(160, 79)
        Me.GroupBox3.TabIndex = 66
        Me.GroupBox3.TabStop = False
        '
        'optBoth
        '
        Me.optBoth.AutoSize = True
        Me.optBoth.Location = New System.Drawing.Point(8, 56)
        Me.optBoth.Name = "optBoth"
        Me.optBoth.Size = New System.Drawing.Size(77, 17)
        Me.optBoth.TabIndex = 54
        Me.optBoth.TabStop = True
        Me.optBoth.Text = "Show Both"
        Me.optBoth.UseVisualStyleBackColor = True
        '
        'optUnCleared
        '
        Me.optUnCleared.Checked = True
        Me.optUnCleared.Location = New System.Drawing.Point(8, 30)
        Me.optUnCleared.Name = "optUnCleared"
        Me.optUnCleared.Size = New System.Drawing.Size(144, 24)
        Me.optUnCleared.TabIndex = 53
        Me.optUnCleared.TabStop = True
        Me.optUnCleared.Text = "Show Open Activities"
        '
        'optCleared
        '
        Me.optCleared.Location = New System.Drawing.Point(8, 8)
        Me.optCleared.Name = "optCleared"
        Me.optCleared.Size = New System.Drawing.Size(144, 24)
        Me.optCleared.TabIndex = 52
        Me.optCleared.Text = "Show Cleared Activities"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 140)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(234, 52)
        Me.Label1.TabIndex = 67
        Me.Label1.Text = "Regarding Filter: Show only the activities where the regarding field is equal to " & _
            "the items below.  Separate each item with a semi-colon.  Click here for more deta" & _
            "ils"
        '
        'txtRegardings
        '
        Me.txtRegardings.Location = New System.Drawing.Point(8, 192)
        Me.txtRegardings.Name = "txtRegardings"
        Me.txtRegardings.Size = New System.Drawing.Size(232, 20)
        Me.txtRegardings.TabIndex = 68
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(5, 219)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 69
        Me.Label2.Text = "Group Filtering:"
        '
        'chkShowForAllContacts
        '
        Me.chkShowForAllContacts.AutoSize = True
        Me.chkShowForAllContacts.Checked = True
        Me.chkShowForAllContacts.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShowForAllContacts.Location = New System.Drawing.Point(8, 234)
        Me.chkShowForAllContacts.Name = "chkShowForAllContacts"
        Me.chkShowForAllContacts.Size = New System.Drawing.Size(294, 17)
        Me.chkShowForAllContacts.TabIndex = 70
        Me.chkShowForAllContacts.Text = "Show Activities for all Contacts within the selected Group"
        Me.chkShowForAllContacts.UseVisualStyleBackColor = True
        '
        'ActivityListPreferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 345)
        Me.Name = "ActivityListPreferences"
        Me.Text = "Activity Preferences"
        Me.Title = "Activity Preferences"
        Me.TopMost = True
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
