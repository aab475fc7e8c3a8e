#Region " Imports "

Imports WelvoVia.ComponentPreferences

#End Region

Partial Class CustomSubEntityPreferences
    Inherits BaseComponentProperties

    Friend WithEvents dtTo As WelvoVia.DateField
    Friend WithEvents dtFrom As WelvoVia.DateField
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboDateField As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkFilterByDate As System.Windows.Forms.CheckBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkFilterByField As System.Windows.Forms.CheckBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents cboEntities As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboColumn As System.Windows.Forms.ComboBox
    Friend WithEvents cboValue As System.Windows.Forms.ComboBox
    Friend WithEvents cboOperator As System.Windows.Forms.ComboBox
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cboEntities = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboColumn = New System.Windows.Forms.ComboBox()
        Me.cboOperator = New System.Windows.Forms.ComboBox()
        Me.cboValue = New System.Windows.Forms.ComboBox()
        Me.cboDateField = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtFrom = New WelvoVia.DateField()
        Me.dtTo = New WelvoVia.DateField()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkFilterByDate = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkFilterByField = New System.Windows.Forms.CheckBox()
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 327)
        Me.Panel2.Size = New System.Drawing.Size(500, 32)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(344, 8)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(424, 8)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.GroupBox3)
        Me.pnlMain.Controls.Add(Me.cboEntities)
        Me.pnlMain.Controls.Add(Me.GroupBox2)
        Me.pnlMain.Controls.Add(Me.Label1)
        Me.pnlMain.Size = New System.Drawing.Size(500, 271)
        '
        'GroupBox1
        '
        Me.GroupBox1.Size = New System.Drawing.Size(488, 1)
        '
        'cboEntities
        '
        Me.cboEntities.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboEntities.FormattingEnabled = True
        Me.cboEntities.Location = New System.Drawing.Point(8, 32)
        Me.cboEntities.Name = "cboEntities"
        Me.cboEntities.Size = New System.Drawing.Size(208, 21)
        Me.cboEntities.Sorted = True
        Me.cboEntities.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Custom SubEntity"
        '
        'cboColumn
        '
        Me.cboColumn.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboColumn.Enabled = False
        Me.cboColumn.FormattingEnabled = True
        Me.cboColumn.Location = New System.Drawing.Point(9, 43)
        Me.cboColumn.Name = "cboColumn"
        Me.cboColumn.Size = New System.Drawing.Size(195, 21)
        Me.cboColumn.Sorted = True
        Me.cboColumn.TabIndex = 2
        '
        'cboOperator
        '
        Me.cboOperator.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOperator.Enabled = False
        Me.cboOperator.FormattingEnabled = True
        Me.cboOperator.Location = New System.Drawing.Point(210, 43)
        Me.cboOperator.Name = "cboOperator"
        Me.cboOperator.Size = New System.Drawing.Size(74, 21)
        Me.cboOperator.TabIndex = 3
        '
        'cboValue
        '
        Me.cboValue.Enabled = False
        Me.cboValue.FormattingEnabled = True
        Me.cboValue.Location = New System.Drawing.Point(290, 43)
        Me.cboValue.Name = "cboValue"
        Me.cboValue.Size = New System.Drawing.Size(190, 21)
        Me.cboValue.TabIndex = 4
        '
        'cboDateField
        '
        Me.cboDateField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateField.Enabled = False
        Me.cboDateField.FormattingEnabled = True
        Me.cboDateField.Location = New System.Drawing.Point(67, 25)
        Me.cboDateField.Name = "cboDateField"
        Me.cboDateField.Size = New System.Drawing.Size(158, 21)
        Me.cboDateField.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 28)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(55, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Date Field"
        '
        'dtFrom
        '
        Me.dtFrom.Enabled = False
        Me.dtFrom.Location = New System.Drawing.Point(9, 52)
        Me.dtFrom.Name = "dtFrom"
        Me.dtFrom.Size = New System.Drawing.Size(216, 24)
        Me.dtFrom.TabIndex = 8
        Me.dtFrom.Title = "From"
        '
        'dtTo
        '
        Me.dtTo.Enabled = False
        Me.dtTo.Location = New System.Drawing.Point(9, 82)
        Me.dtTo.Name = "dtTo"
        Me.dtTo.Size = New System.Drawing.Size(216, 24)
        Me.dtTo.TabIndex = 9
        Me.dtTo.Title = "To"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkFilterByDate)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.dtTo)
        Me.GroupBox2.Controls.Add(Me.cboDateField)
        Me.GroupBox2.Controls.Add(Me.dtFrom)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 68)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(238, 119)
        Me.GroupBox2.TabIndex = 10
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Filter by Date"
        '
        'chkFilterByDate
        '
        Me.chkFilterByDate.AutoSize = True
        Me.chkFilterByDate.Location = New System.Drawing.Point(79, 3)
        Me.chkFilterByDate.Name = "chkFilterByDate"
        Me.chkFilterByDate.Size = New System.Drawing.Size(15, 14)
        Me.chkFilterByDate.TabIndex = 10
        Me.chkFilterByDate.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Field"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(207, 24)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(48, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Operator"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(287, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(34, 13)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Value"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkFilterByField)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.cboColumn)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.cboOperator)
        Me.GroupBox3.Controls.Add(Me.cboValue)
        Me.GroupBox3.Location = New System.Drawing.Point(9, 193)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(488, 74)
        Me.GroupBox3.TabIndex = 14
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Filter by Field"
        '
        'chkFilterByField
        '
        Me.chkFilterByField.AutoSize = True
        Me.chkFilterByField.Location = New System.Drawing.Point(78, 0)
        Me.chkFilterByField.Name = "chkFilterByField"
        Me.chkFilterByField.Size = New System.Drawing.Size(15, 14)
        Me.chkFilterByField.TabIndex = 14
        Me.chkFilterByField.UseVisualStyleBackColor = True
        '
        'CustomSubEntityPreferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(500, 359)
        Me.Name = "CustomSubEntityPreferences"
        Me.Text = "CustomSubEntity Preferences"
        Me.Title = "Sub Entity Preferences"
        Me.TopMost = True
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
