<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportSchema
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
        Me.lblFile = New System.Windows.Forms.Label
        Me.txtFile = New System.Windows.Forms.TextBox
        Me.btnBrowse = New System.Windows.Forms.Button
        Me.lblTables = New System.Windows.Forms.Label
        Me.chkTables = New System.Windows.Forms.CheckedListBox
        Me.lblFiles = New System.Windows.Forms.Label
        Me.chkFiles = New System.Windows.Forms.CheckedListBox
        Me.lstLog = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.Location = New System.Drawing.Point(12, 55)
        Me.lblFile.Size = New System.Drawing.Size(80, 20)
        Me.lblFile.Text = "Schema file:"
        Me.lblFile.Name = "lblFile"
        '
        'txtFile
        '
        Me.txtFile.Location = New System.Drawing.Point(96, 52)
        Me.txtFile.Size = New System.Drawing.Size(312, 20)
        Me.txtFile.Name = "txtFile"
        '
        'btnBrowse
        '
        Me.btnBrowse.Location = New System.Drawing.Point(414, 50)
        Me.btnBrowse.Size = New System.Drawing.Size(75, 23)
        Me.btnBrowse.Text = "Browse..."
        Me.btnBrowse.Name = "btnBrowse"
        '
        'lblTables
        '
        Me.lblTables.Location = New System.Drawing.Point(12, 82)
        Me.lblTables.Size = New System.Drawing.Size(230, 16)
        Me.lblTables.Text = "Tables:"
        Me.lblTables.Name = "lblTables"
        '
        'chkTables
        '
        Me.chkTables.CheckOnClick = True
        Me.chkTables.DisplayMember = "TableDisplayName"
        Me.chkTables.Location = New System.Drawing.Point(12, 100)
        Me.chkTables.Size = New System.Drawing.Size(230, 109)
        Me.chkTables.Name = "chkTables"
        '
        'lblFiles
        '
        Me.lblFiles.Location = New System.Drawing.Point(259, 82)
        Me.lblFiles.Size = New System.Drawing.Size(230, 16)
        Me.lblFiles.Text = "Layouts and templates:"
        Me.lblFiles.Name = "lblFiles"
        '
        'chkFiles
        '
        Me.chkFiles.CheckOnClick = True
        Me.chkFiles.DisplayMember = "Name"
        Me.chkFiles.Location = New System.Drawing.Point(259, 100)
        Me.chkFiles.Size = New System.Drawing.Size(230, 109)
        Me.chkFiles.Name = "chkFiles"
        '
        'lstLog
        '
        Me.lstLog.HorizontalScrollbar = True
        Me.lstLog.Location = New System.Drawing.Point(12, 218)
        Me.lstLog.Size = New System.Drawing.Size(477, 134)
        Me.lstLog.Name = "lstLog"
        '
        'ImportSchema
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(501, 400)
        Me.Controls.Add(Me.lstLog)
        Me.Controls.Add(Me.chkFiles)
        Me.Controls.Add(Me.lblFiles)
        Me.Controls.Add(Me.chkTables)
        Me.Controls.Add(Me.lblTables)
        Me.Controls.Add(Me.btnBrowse)
        Me.Controls.Add(Me.txtFile)
        Me.Controls.Add(Me.lblFile)
        Me.Name = "ImportSchema"
        Me.Text = "Import Schema"
        Me.Title = "Import Schema"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents txtFile As System.Windows.Forms.TextBox
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents lblTables As System.Windows.Forms.Label
    Friend WithEvents chkTables As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblFiles As System.Windows.Forms.Label
    Friend WithEvents chkFiles As System.Windows.Forms.CheckedListBox
    Friend WithEvents lstLog As System.Windows.Forms.ListBox
End Class
