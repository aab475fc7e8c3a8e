<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Tables
    Inherits BaseEntityManagerPanel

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
        Me.lstTables = New System.Windows.Forms.ListBox
        Me.pnlLinks = New System.Windows.Forms.FlowLayoutPanel
        Me.lnkAddTable = New System.Windows.Forms.LinkLabel
        Me.lnkEditTable = New System.Windows.Forms.LinkLabel
        Me.lnkDefineFields = New System.Windows.Forms.LinkLabel
        Me.lnkDefineRelationships = New System.Windows.Forms.LinkLabel
        Me.SuspendLayout()
        '
        'lstTables
        '
        Me.lstTables.Location = New System.Drawing.Point(0, 0)
        Me.lstTables.Size = New System.Drawing.Size(400, 300)
        Me.lstTables.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTables.Name = "lstTables"
        '
        'pnlLinks
        '
        Me.pnlLinks.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlLinks.Size = New System.Drawing.Size(400, 24)
        Me.pnlLinks.Name = "pnlLinks"
        Me.pnlLinks.Controls.Add(Me.lnkAddTable)
        Me.pnlLinks.Controls.Add(Me.lnkEditTable)
        Me.pnlLinks.Controls.Add(Me.lnkDefineFields)
        Me.pnlLinks.Controls.Add(Me.lnkDefineRelationships)
        '
        'lnkAddTable
        '
        Me.lnkAddTable.AutoSize = True
        Me.lnkAddTable.Text = "Add Table"
        Me.lnkAddTable.Name = "lnkAddTable"
        '
        'lnkEditTable
        '
        Me.lnkEditTable.AutoSize = True
        Me.lnkEditTable.Text = "Edit Table"
        Me.lnkEditTable.Name = "lnkEditTable"
        '
        'lnkDefineFields
        '
        Me.lnkDefineFields.AutoSize = True
        Me.lnkDefineFields.Text = "Define Fields"
        Me.lnkDefineFields.Name = "lnkDefineFields"
        '
        'lnkDefineRelationships
        '
        Me.lnkDefineRelationships.AutoSize = True
        Me.lnkDefineRelationships.Text = "Define Relationships"
        Me.lnkDefineRelationships.Name = "lnkDefineRelationships"
        '
        'Tables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 300)
        Me.Controls.Add(Me.lstTables)
        Me.Controls.Add(Me.pnlLinks)
        Me.Name = "Tables"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lstTables As System.Windows.Forms.ListBox
    Friend WithEvents pnlLinks As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lnkAddTable As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkEditTable As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDefineFields As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDefineRelationships As System.Windows.Forms.LinkLabel
End Class
