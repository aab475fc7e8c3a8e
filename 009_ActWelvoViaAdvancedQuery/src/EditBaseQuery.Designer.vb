<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EditBaseQuery
    Inherits System.Windows.Forms.Form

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
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.txtDescription = New System.Windows.Forms.TextBox()
        Me.lblQuerySQL = New System.Windows.Forms.Label()
        Me.txtQuerySQL = New System.Windows.Forms.TextBox()
        Me.lblFinalSQL = New System.Windows.Forms.Label()
        Me.txtFinalSQL = New System.Windows.Forms.TextBox()
        Me.lblReturnSQL = New System.Windows.Forms.Label()
        Me.txtReturnSQL = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Name = "lblName"
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Name"
        '
        'txtName
        '
        Me.txtName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtName.Location = New System.Drawing.Point(90, 12)
        Me.txtName.Multiline = False
        Me.txtName.Name = "txtName"
        Me.txtName.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.txtName.Size = New System.Drawing.Size(440, 20)
        Me.txtName.TabIndex = 1
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(12, 43)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.TabIndex = 2
        Me.lblDescription.Text = "Description"
        '
        'txtDescription
        '
        Me.txtDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDescription.Location = New System.Drawing.Point(90, 40)
        Me.txtDescription.Multiline = True
        Me.txtDescription.Name = "txtDescription"
        Me.txtDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtDescription.Size = New System.Drawing.Size(440, 60)
        Me.txtDescription.TabIndex = 3
        '
        'lblQuerySQL
        '
        Me.lblQuerySQL.AutoSize = True
        Me.lblQuerySQL.Location = New System.Drawing.Point(12, 111)
        Me.lblQuerySQL.Name = "lblQuerySQL"
        Me.lblQuerySQL.TabIndex = 4
        Me.lblQuerySQL.Text = "Query SQL"
        '
        'txtQuerySQL
        '
        Me.txtQuerySQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtQuerySQL.Location = New System.Drawing.Point(90, 108)
        Me.txtQuerySQL.Multiline = True
        Me.txtQuerySQL.Name = "txtQuerySQL"
        Me.txtQuerySQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtQuerySQL.Size = New System.Drawing.Size(440, 80)
        Me.txtQuerySQL.TabIndex = 5
        '
        'lblFinalSQL
        '
        Me.lblFinalSQL.AutoSize = True
        Me.lblFinalSQL.Location = New System.Drawing.Point(12, 199)
        Me.lblFinalSQL.Name = "lblFinalSQL"
        Me.lblFinalSQL.TabIndex = 6
        Me.lblFinalSQL.Text = "Final SQL"
        '
        'txtFinalSQL
        '
        Me.txtFinalSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFinalSQL.Location = New System.Drawing.Point(90, 196)
        Me.txtFinalSQL.Multiline = True
        Me.txtFinalSQL.Name = "txtFinalSQL"
        Me.txtFinalSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtFinalSQL.Size = New System.Drawing.Size(440, 80)
        Me.txtFinalSQL.TabIndex = 7
        '
        'lblReturnSQL
        '
        Me.lblReturnSQL.AutoSize = True
        Me.lblReturnSQL.Location = New System.Drawing.Point(12, 287)
        Me.lblReturnSQL.Name = "lblReturnSQL"
        Me.lblReturnSQL.TabIndex = 8
        Me.lblReturnSQL.Text = "Return SQL"
        '
        'txtReturnSQL
        '
        Me.txtReturnSQL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReturnSQL.Location = New System.Drawing.Point(90, 284)
        Me.txtReturnSQL.Multiline = True
        Me.txtReturnSQL.Name = "txtReturnSQL"
        Me.txtReturnSQL.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtReturnSQL.Size = New System.Drawing.Size(440, 40)
        Me.txtReturnSQL.TabIndex = 9
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(374, 336)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 10
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(455, 336)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 11
        Me.btnCancel.Text = "Cancel"
        '
        'EditBaseQuery
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(542, 370)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.lblDescription)
        Me.Controls.Add(Me.txtDescription)
        Me.Controls.Add(Me.lblQuerySQL)
        Me.Controls.Add(Me.txtQuerySQL)
        Me.Controls.Add(Me.lblFinalSQL)
        Me.Controls.Add(Me.txtFinalSQL)
        Me.Controls.Add(Me.lblReturnSQL)
        Me.Controls.Add(Me.txtReturnSQL)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.MinimizeBox = False
        Me.Name = "EditBaseQuery"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit Base Query"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents txtDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblQuerySQL As System.Windows.Forms.Label
    Friend WithEvents txtQuerySQL As System.Windows.Forms.TextBox
    Friend WithEvents lblFinalSQL As System.Windows.Forms.Label
    Friend WithEvents txtFinalSQL As System.Windows.Forms.TextBox
    Friend WithEvents lblReturnSQL As System.Windows.Forms.Label
    Friend WithEvents txtReturnSQL As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
