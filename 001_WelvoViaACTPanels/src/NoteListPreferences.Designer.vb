Partial Class NoteListPreferences
    Inherits BaseComponentProperties

    Friend WithEvents dfFrom As WelvoVia.DateField
    Friend WithEvents dfTo As WelvoVia.DateField
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboDateField As System.Windows.Forms.ComboBox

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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.dfFrom = New WelvoVia.DateField
        Me.dfTo = New WelvoVia.DateField
        Me.Label1 = New System.Windows.Forms.Label
        Me.cboDateField = New System.Windows.Forms.ComboBox
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 277)
        Me.Panel2.Size = New System.Drawing.Size(474, 32)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(312, 8)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(392, 8)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.cboDateField)
        Me.pnlMain.Controls.Add(Me.dfTo)
        Me.pnlMain.Controls.Add(Me.dfFrom)
        Me.pnlMain.Controls.Add(Me.Label1)
        Me.pnlMain.Size = New System.Drawing.Size(474, 221)
        '
        'GroupBox1
        '
        Me.GroupBox1.Size = New System.Drawing.Size(460, 1)
        '
        'dfFrom
        '
        Me.dfFrom.Location = New System.Drawing.Point(13, 55)
        Me.dfFrom.Name = "dfFrom"
        Me.dfFrom.Size = New System.Drawing.Size(216, 24)
        Me.dfFrom.TabIndex = 31
        Me.dfFrom.Title = "From"
        '
        'dfTo
        '
        Me.dfTo.Location = New System.Drawing.Point(13, 79)
        Me.dfTo.Name = "dfTo"
        Me.dfTo.Size = New System.Drawing.Size(216, 24)
        Me.dfTo.TabIndex = 32
        Me.dfTo.Title = "To"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 13)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Date Field To Filter On"
        '
        'cboDateField
        '
        Me.cboDateField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDateField.FormattingEnabled = True
        Me.cboDateField.Location = New System.Drawing.Point(13, 28)
        Me.cboDateField.Name = "cboDateField"
        Me.cboDateField.Size = New System.Drawing.Size(216, 21)
        Me.cboDateField.TabIndex = 55
        '
        'NoteListPreferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 309)
        Me.Name = "NoteListPreferences"
        Me.Text = "Notes Preferences"
        Me.Title = "Notes Preferences"
        Me.TopMost = True
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
