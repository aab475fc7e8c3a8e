<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MailMergeRecordHistoryForm
    Inherits BaseDialog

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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkRecordHistory = New System.Windows.Forms.CheckBox
        Me.txtRegarding = New System.Windows.Forms.TextBox
        Me.lblFilename = New System.Windows.Forms.Label
        Me.txtFilename = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'chkRecordHistory
        '
        Me.chkRecordHistory.Location = New System.Drawing.Point(12, 52)
        Me.chkRecordHistory.Size = New System.Drawing.Size(356, 24)
        Me.chkRecordHistory.Checked = True
        Me.chkRecordHistory.Text = "Record a history of the document sent"
        Me.chkRecordHistory.Name = "chkRecordHistory"
        '
        'txtRegarding
        '
        Me.txtRegarding.Location = New System.Drawing.Point(12, 82)
        Me.txtRegarding.Size = New System.Drawing.Size(356, 20)
        Me.txtRegarding.Text = "Letter Sent"
        Me.txtRegarding.Name = "txtRegarding"
        '
        'lblFilename
        '
        Me.lblFilename.Location = New System.Drawing.Point(12, 112)
        Me.lblFilename.Size = New System.Drawing.Size(120, 20)
        Me.lblFilename.Text = "Attach document as:"
        Me.lblFilename.Name = "lblFilename"
        '
        'txtFilename
        '
        Me.txtFilename.Location = New System.Drawing.Point(136, 110)
        Me.txtFilename.Size = New System.Drawing.Size(232, 20)
        Me.txtFilename.Text = "Letter"
        Me.txtFilename.Name = "txtFilename"
        '
        'MailMergeRecordHistoryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 190)
        Me.Controls.Add(Me.txtFilename)
        Me.Controls.Add(Me.lblFilename)
        Me.Controls.Add(Me.txtRegarding)
        Me.Controls.Add(Me.chkRecordHistory)
        Me.Name = "MailMergeRecordHistoryForm"
        Me.Text = "Record History"
        Me.Title = "Record History"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkRecordHistory As System.Windows.Forms.CheckBox
    Friend WithEvents txtRegarding As System.Windows.Forms.TextBox
    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
End Class
