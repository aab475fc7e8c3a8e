<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LookupFieldControl
    Inherits WelvoVia.Designer.BaseFieldControl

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
        Me.lblLabel = New System.Windows.Forms.Label
        Me.txtText = New WelvoVia.Designer.NuPicklistControl
        Me.txtTextBox = New System.Windows.Forms.TextBox
        Me.btnExtra = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblLabel
        '
        Me.lblLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLabel.Location = New System.Drawing.Point(0, 0)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(50, 21)
        Me.lblLabel.TabIndex = 1
        Me.lblLabel.Text = "Label1"
        Me.lblLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtText
        '
        Me.txtText.AutoSize = True
        Me.txtText.BackColor = System.Drawing.SystemColors.Window
        Me.txtText.CustomEntityList = Nothing
        Me.txtText.DisplayHyperlink = True
        Me.txtText.DownArrowDoesDropDown = True
        Me.txtText.ForceWriteable = False
        Me.txtText.HookupCurrencyManagerEvents = True
        Me.txtText.InputKeys = Nothing
        Me.txtText.Location = New System.Drawing.Point(268, 0)
        Me.txtText.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(45, 27)
        Me.txtText.TabIndex = 2
        Me.txtText.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'txtTextBox
        '
        Me.txtTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.txtTextBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtTextBox.Location = New System.Drawing.Point(50, 0)
        Me.txtTextBox.Multiline = True
        Me.txtTextBox.Name = "txtTextBox"
        Me.txtTextBox.ReadOnly = True
        Me.txtTextBox.Size = New System.Drawing.Size(22, 21)
        Me.txtTextBox.TabIndex = 3
        '
        'btnExtra
        '
        Me.btnExtra.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnExtra.Image = My.Resources.Resources.Search
        Me.btnExtra.Location = New System.Drawing.Point(72, 0)
        Me.btnExtra.Margin = New System.Windows.Forms.Padding(0, 2, 3, 3)
        Me.btnExtra.Name = "btnExtra"
        Me.btnExtra.Size = New System.Drawing.Size(25, 21)
        Me.btnExtra.TabIndex = 101
        Me.btnExtra.UseVisualStyleBackColor = True
        '
        'LookupFieldControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.btnExtra)
        Me.Controls.Add(Me.txtTextBox)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.lblLabel)
        Me.Name = "LookupFieldControl"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents txtText As WelvoVia.Designer.NuPicklistControl
    Friend WithEvents txtTextBox As System.Windows.Forms.TextBox
    Friend WithEvents btnExtra As System.Windows.Forms.Button

End Class
