<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Lookup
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
        Me.lblField = New System.Windows.Forms.Label
        Me.cboField = New System.Windows.Forms.ComboBox
        Me.lblValue = New System.Windows.Forms.Label
        Me.txtValue = New System.Windows.Forms.TextBox
        Me.lnkFind = New System.Windows.Forms.LinkLabel
        Me.grdResults = New WelvoVia.Designer.CSEDataGrid
        Me.SuspendLayout()
        '
        'lblField
        '
        Me.lblField.Location = New System.Drawing.Point(12, 52)
        Me.lblField.Size = New System.Drawing.Size(60, 20)
        Me.lblField.Text = "Field:"
        Me.lblField.Name = "lblField"
        '
        'cboField
        '
        Me.cboField.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboField.Location = New System.Drawing.Point(80, 50)
        Me.cboField.Size = New System.Drawing.Size(200, 21)
        Me.cboField.Name = "cboField"
        '
        'lblValue
        '
        Me.lblValue.Location = New System.Drawing.Point(12, 80)
        Me.lblValue.Size = New System.Drawing.Size(60, 20)
        Me.lblValue.Text = "Value:"
        Me.lblValue.Name = "lblValue"
        '
        'txtValue
        '
        Me.txtValue.Location = New System.Drawing.Point(80, 78)
        Me.txtValue.Size = New System.Drawing.Size(200, 20)
        Me.txtValue.Name = "txtValue"
        '
        'lnkFind
        '
        Me.lnkFind.Location = New System.Drawing.Point(290, 80)
        Me.lnkFind.Size = New System.Drawing.Size(80, 20)
        Me.lnkFind.Text = "Look up"
        Me.lnkFind.Name = "lnkFind"
        '
        'grdResults
        '
        Me.grdResults.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdResults.Location = New System.Drawing.Point(12, 108)
        Me.grdResults.Size = New System.Drawing.Size(560, 250)
        Me.grdResults.Name = "grdResults"
        '
        'Lookup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 410)
        Me.Controls.Add(Me.grdResults)
        Me.Controls.Add(Me.lnkFind)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.lblValue)
        Me.Controls.Add(Me.cboField)
        Me.Controls.Add(Me.lblField)
        Me.Name = "Lookup"
        Me.Text = "Lookup"
        Me.Title = "Lookup"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cboField As System.Windows.Forms.ComboBox
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents txtValue As System.Windows.Forms.TextBox
    Friend WithEvents lnkFind As System.Windows.Forms.LinkLabel
    Friend WithEvents grdResults As WelvoVia.Designer.CSEDataGrid
End Class
