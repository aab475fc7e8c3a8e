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
        Me.lblScreenName = New System.Windows.Forms.Label
        Me.txtScreenName = New System.Windows.Forms.TextBox
        Me.lnkAddScreen = New System.Windows.Forms.LinkLabel
        Me.lblRows = New System.Windows.Forms.Label
        Me.nudRows = New System.Windows.Forms.NumericUpDown
        Me.lblCols = New System.Windows.Forms.Label
        Me.nudCols = New System.Windows.Forms.NumericUpDown
        Me.clbFields = New System.Windows.Forms.CheckedListBox
        Me.lnkDeleteScreen = New System.Windows.Forms.LinkLabel
        Me.lnkDesignScreen = New System.Windows.Forms.LinkLabel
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
        Me.lstScreens.Size = New System.Drawing.Size(396, 100)
        Me.lstScreens.Name = "lstScreens"
        '
        'lblScreenName
        '
        Me.lblScreenName.Location = New System.Drawing.Point(12, 190)
        Me.lblScreenName.Size = New System.Drawing.Size(90, 20)
        Me.lblScreenName.Text = "Screen name:"
        Me.lblScreenName.Name = "lblScreenName"
        '
        'txtScreenName
        '
        Me.txtScreenName.Location = New System.Drawing.Point(104, 187)
        Me.txtScreenName.Size = New System.Drawing.Size(200, 20)
        Me.txtScreenName.Name = "txtScreenName"
        '
        'lnkAddScreen
        '
        Me.lnkAddScreen.Location = New System.Drawing.Point(310, 190)
        Me.lnkAddScreen.Size = New System.Drawing.Size(98, 20)
        Me.lnkAddScreen.Text = "Add Screen"
        Me.lnkAddScreen.Name = "lnkAddScreen"
        '
        'lblRows
        '
        Me.lblRows.Location = New System.Drawing.Point(12, 216)
        Me.lblRows.Size = New System.Drawing.Size(90, 20)
        Me.lblRows.Text = "Rows:"
        Me.lblRows.Name = "lblRows"
        '
        'nudRows
        '
        Me.nudRows.Location = New System.Drawing.Point(104, 213)
        Me.nudRows.Size = New System.Drawing.Size(60, 20)
        Me.nudRows.Minimum = New Decimal(1)
        Me.nudRows.Maximum = New Decimal(100)
        Me.nudRows.Name = "nudRows"
        '
        'lblCols
        '
        Me.lblCols.Location = New System.Drawing.Point(180, 216)
        Me.lblCols.Size = New System.Drawing.Size(60, 20)
        Me.lblCols.Text = "Columns:"
        Me.lblCols.Name = "lblCols"
        '
        'nudCols
        '
        Me.nudCols.Location = New System.Drawing.Point(244, 213)
        Me.nudCols.Size = New System.Drawing.Size(60, 20)
        Me.nudCols.Minimum = New Decimal(1)
        Me.nudCols.Maximum = New Decimal(100)
        Me.nudCols.Name = "nudCols"
        '
        'clbFields
        '
        Me.clbFields.Location = New System.Drawing.Point(12, 242)
        Me.clbFields.Size = New System.Drawing.Size(396, 120)
        Me.clbFields.CheckOnClick = True
        Me.clbFields.Name = "clbFields"
        '
        'lnkDeleteScreen
        '
        Me.lnkDeleteScreen.Location = New System.Drawing.Point(12, 368)
        Me.lnkDeleteScreen.Size = New System.Drawing.Size(120, 20)
        Me.lnkDeleteScreen.Text = "Delete Screen"
        Me.lnkDeleteScreen.Name = "lnkDeleteScreen"
        '
        'lnkDesignScreen
        '
        Me.lnkDesignScreen.Location = New System.Drawing.Point(140, 368)
        Me.lnkDesignScreen.Size = New System.Drawing.Size(120, 20)
        Me.lnkDesignScreen.Text = "Design Screen"
        Me.lnkDesignScreen.Name = "lnkDesignScreen"
        '
        'DefineScreens
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 440)
        Me.Controls.Add(Me.lnkDesignScreen)
        Me.Controls.Add(Me.lnkDeleteScreen)
        Me.Controls.Add(Me.clbFields)
        Me.Controls.Add(Me.nudCols)
        Me.Controls.Add(Me.lblCols)
        Me.Controls.Add(Me.nudRows)
        Me.Controls.Add(Me.lblRows)
        Me.Controls.Add(Me.lnkAddScreen)
        Me.Controls.Add(Me.txtScreenName)
        Me.Controls.Add(Me.lblScreenName)
        Me.Controls.Add(Me.lstScreens)
        Me.Controls.Add(Me.cboTable)
        Me.Name = "DefineScreens"
        Me.Text = "Design Custom Table Screens"
        Me.Title = "Design Custom Table Screens"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cboTable As System.Windows.Forms.ComboBox
    Friend WithEvents lstScreens As System.Windows.Forms.ListBox
    Friend WithEvents lblScreenName As System.Windows.Forms.Label
    Friend WithEvents txtScreenName As System.Windows.Forms.TextBox
    Friend WithEvents lnkAddScreen As System.Windows.Forms.LinkLabel
    Friend WithEvents lblRows As System.Windows.Forms.Label
    Friend WithEvents nudRows As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblCols As System.Windows.Forms.Label
    Friend WithEvents nudCols As System.Windows.Forms.NumericUpDown
    Friend WithEvents clbFields As System.Windows.Forms.CheckedListBox
    Friend WithEvents lnkDeleteScreen As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkDesignScreen As System.Windows.Forms.LinkLabel
End Class
