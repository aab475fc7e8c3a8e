Partial Class SelectGroup

    Protected Overloads Overrides Sub dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lstGroups As System.Windows.Forms.ListBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstGroups = New System.Windows.Forms.ListBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 277)
        Me.Panel2.Size = New System.Drawing.Size(346, 32)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(186, 8)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(266, 8)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.Label1)
        Me.pnlMain.Controls.Add(Me.lstGroups)
        Me.pnlMain.Size = New System.Drawing.Size(346, 221)
        '
        'GroupBox1
        '
        Me.GroupBox1.Size = New System.Drawing.Size(328, 1)
        '
        'lstGroups
        '
        Me.lstGroups.Location = New System.Drawing.Point(8, 40)
        Me.lstGroups.Name = "lstGroups"
        Me.lstGroups.Size = New System.Drawing.Size(328, 173)
        Me.lstGroups.Sorted = True
        Me.lstGroups.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(320, 32)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Select a group to filter your information by.  It will show only data for the con" & _
            "tacts within that group."
        '
        'SelectGroup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(346, 309)
        Me.Name = "SelectGroup"
        Me.Text = "Select Group"
        Me.Title = "Group"
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
