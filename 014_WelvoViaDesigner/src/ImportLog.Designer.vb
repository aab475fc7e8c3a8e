<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportLog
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
        Me.lstLog = New System.Windows.Forms.ListBox
        Me.ProgressBar = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblNewRecords = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstLog
        '
        Me.lstLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstLog.FormattingEnabled = True
        Me.lstLog.Location = New System.Drawing.Point(0, 0)
        Me.lstLog.Name = "lstLog"
        Me.lstLog.Size = New System.Drawing.Size(488, 386)
        Me.lstLog.TabIndex = 0
        '
        'ProgressBar
        '
        Me.ProgressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar.Location = New System.Drawing.Point(0, 386)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(488, 23)
        Me.ProgressBar.TabIndex = 1
        Me.ProgressBar.Text = "[Formatted]"
        Me.ProgressBar.Visible = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblNewRecords)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 409)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(488, 21)
        Me.Panel1.TabIndex = 2
        '
        'lblNewRecords
        '
        Me.lblNewRecords.AutoSize = True
        Me.lblNewRecords.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblNewRecords.Location = New System.Drawing.Point(0, 0)
        Me.lblNewRecords.Name = "lblNewRecords"
        Me.lblNewRecords.Size = New System.Drawing.Size(39, 13)
        Me.lblNewRecords.TabIndex = 0
        Me.lblNewRecords.Text = "Label1"
        '
        'ImportLog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(488, 430)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ImportLog"
        Me.Text = "ImportLog"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
    Friend WithEvents ProgressBar As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblNewRecords As System.Windows.Forms.Label
End Class
