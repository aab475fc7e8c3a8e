<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GridFieldControl
    Inherits BaseFieldControl

    'Form overrides dispose to clean up the component list.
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
        Me.grdData = New CSEDataGrid
        Me.lblLabel = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'grdData
        '
        Me.grdData.ChildRecord = Nothing
        Me.grdData.CustomEntityList = Nothing
        Me.grdData.CustomTable = Nothing
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Left
        Me.grdData.Location = New System.Drawing.Point(39, 0)
        Me.grdData.Name = "grdData"
        Me.grdData.ParentRecord = Nothing
        Me.grdData.Relationship = Nothing
        Me.grdData.ShowAddButton = True
        Me.grdData.ShowDeleteButton = True
        Me.grdData.ShowType = CSEDataGrid.ShowTypes.ParentRecords
        Me.grdData.Size = New System.Drawing.Size(495, 202)
        Me.grdData.TabIndex = 0
        '
        'lblLabel
        '
        Me.lblLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLabel.Location = New System.Drawing.Point(0, 0)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(39, 202)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "Label1"
        '
        'GridFieldControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.grdData)
        Me.Controls.Add(Me.lblLabel)
        Me.Name = "GridFieldControl"
        Me.Size = New System.Drawing.Size(630, 202)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdData As CSEDataGrid
    Friend WithEvents lblLabel As System.Windows.Forms.Label

End Class
