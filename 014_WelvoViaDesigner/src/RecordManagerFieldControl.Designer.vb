<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RecordManagerFieldControl
    Inherits WelvoVia.Designer.BaseFieldControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblLabel = New System.Windows.Forms.Label
        Me.cboRecordManager = New RecordManagerControl(Nothing)
        Me.SuspendLayout()
        '
        'lblLabel
        '
        Me.lblLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLabel.Location = New System.Drawing.Point(0, 0)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(39, 27)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "Label1"
        Me.lblLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboRecordManager
        '
        Me.cboRecordManager.Dock = System.Windows.Forms.DockStyle.Left
        Me.cboRecordManager.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRecordManager.FormattingEnabled = True
        Me.cboRecordManager.Location = New System.Drawing.Point(39, 0)
        Me.cboRecordManager.Name = "cboRecordManager"
        Me.cboRecordManager.Size = New System.Drawing.Size(121, 21)
        Me.cboRecordManager.TabIndex = 1
        '
        'RecordManagerFieldControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.cboRecordManager)
        Me.Controls.Add(Me.lblLabel)
        Me.Name = "RecordManagerFieldControl"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents cboRecordManager As WelvoVia.Designer.RecordManagerControl

End Class
