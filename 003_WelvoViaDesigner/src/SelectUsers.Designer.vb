<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectUsers
    Inherits WelvoVia.Designer.BaseDialog

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstAllUsers = New System.Windows.Forms.ListView
        Me.lstSelectedUsers = New System.Windows.Forms.ListView
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnAddAll = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnRemoveAll = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblNumLicenses = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lstAllUsers
        '
        Me.lstAllUsers.Location = New System.Drawing.Point(21, 108)
        Me.lstAllUsers.Name = "lstAllUsers"
        Me.lstAllUsers.Size = New System.Drawing.Size(170, 230)
        Me.lstAllUsers.TabIndex = 3
        Me.lstAllUsers.UseCompatibleStateImageBehavior = False
        '
        'lstSelectedUsers
        '
        Me.lstSelectedUsers.Location = New System.Drawing.Point(281, 108)
        Me.lstSelectedUsers.Name = "lstSelectedUsers"
        Me.lstSelectedUsers.Size = New System.Drawing.Size(170, 230)
        Me.lstSelectedUsers.TabIndex = 4
        Me.lstSelectedUsers.UseCompatibleStateImageBehavior = False
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(217, 145)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(38, 32)
        Me.btnAdd.TabIndex = 5
        Me.btnAdd.Text = ">"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnAddAll
        '
        Me.btnAddAll.Location = New System.Drawing.Point(217, 183)
        Me.btnAddAll.Name = "btnAddAll"
        Me.btnAddAll.Size = New System.Drawing.Size(38, 32)
        Me.btnAddAll.TabIndex = 6
        Me.btnAddAll.Text = ">>"
        Me.btnAddAll.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(217, 234)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(38, 32)
        Me.btnRemove.TabIndex = 7
        Me.btnRemove.Text = "<"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnRemoveAll
        '
        Me.btnRemoveAll.Location = New System.Drawing.Point(217, 272)
        Me.btnRemoveAll.Name = "btnRemoveAll"
        Me.btnRemoveAll.Size = New System.Drawing.Size(38, 32)
        Me.btnRemoveAll.TabIndex = 8
        Me.btnRemoveAll.Text = "<<"
        Me.btnRemoveAll.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(18, 43)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(433, 44)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "This product is licensed Per-User.  This means that you must purchase a license f" & _
            "or each user in your database.  Please allocate the licenses you've purchased to " & _
            "the users in your database."
        '
        'lblNumLicenses
        '
        Me.lblNumLicenses.AutoSize = True
        Me.lblNumLicenses.Location = New System.Drawing.Point(18, 87)
        Me.lblNumLicenses.Name = "lblNumLicenses"
        Me.lblNumLicenses.Size = New System.Drawing.Size(310, 13)
        Me.lblNumLicenses.TabIndex = 10
        Me.lblNumLicenses.Text = "You have X licenses total.  You have selected a total of X users."
        '
        'SelectUsers
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(485, 369)
        Me.Controls.Add(Me.lstSelectedUsers)
        Me.Controls.Add(Me.lblNumLicenses)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnRemove)
        Me.Controls.Add(Me.btnRemoveAll)
        Me.Controls.Add(Me.btnAdd)
        Me.Controls.Add(Me.lstAllUsers)
        Me.Controls.Add(Me.btnAddAll)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SelectUsers"
        Me.ShowCancelButton = True
        Me.ShowOKButton = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Users"
        Me.Title = "Select Users"
        Me.Controls.SetChildIndex(Me.btnAddAll, 0)
        Me.Controls.SetChildIndex(Me.lstAllUsers, 0)
        Me.Controls.SetChildIndex(Me.btnAdd, 0)
        Me.Controls.SetChildIndex(Me.btnRemoveAll, 0)
        Me.Controls.SetChildIndex(Me.btnRemove, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.lblNumLicenses, 0)
        Me.Controls.SetChildIndex(Me.lstSelectedUsers, 0)
        Me.Controls.SetChildIndex(Me.pnlFooter, 0)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstAllUsers As System.Windows.Forms.ListView
    Friend WithEvents lstSelectedUsers As System.Windows.Forms.ListView
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnAddAll As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnRemoveAll As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblNumLicenses As System.Windows.Forms.Label
End Class
