<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DefineScreens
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
        Me.cboTable = New System.Windows.Forms.ComboBox
        Me.lstScreens = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'cboTable
        '
        Me.cboTable.Location = New System.Drawing.Point(12, 52)
        Me.cboTable.Size = New System.Drawing.Size(396, 21)
        Me.cboTable.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTable.Name = "cboTable"
        '
        'lstScreens
        '
        Me.lstScreens.Location = New System.Drawing.Point(12, 80)
        Me.lstScreens.Size = New System.Drawing.Size(396, 160)
        Me.lstScreens.Name = "lstScreens"
        '
        'DefineScreens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 300)
        Me.Controls.Add(Me.lstScreens)
        Me.Controls.Add(Me.cboTable)
        Me.Name = "DefineScreens"
        Me.Text = "Design Custom Table Screens"
        Me.Title = "Design Custom Table Screens"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboTable As System.Windows.Forms.ComboBox
    Friend WithEvents lstScreens As System.Windows.Forms.ListBox
End Class
