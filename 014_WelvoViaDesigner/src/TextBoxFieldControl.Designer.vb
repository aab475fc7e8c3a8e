<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextBoxFieldControl
    Inherits BaseFieldControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        RemoveHandler CtrlActivator.Click, AddressOf CtrlActivator_Clicked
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
        Me.txtText = New NuPicklistControl
        Me.SuspendLayout()
        '
        'lblLabel
        '
        Me.lblLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblLabel.Location = New System.Drawing.Point(0, 0)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(50, 21)
        Me.lblLabel.TabIndex = 0
        Me.lblLabel.Text = "Label1"
        Me.lblLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtText
        '
        Me.txtText.AutoSize = True
        Me.txtText.BackColor = System.Drawing.SystemColors.Window
        Me.txtText.CustomEntityList = Nothing
        Me.txtText.DisplayHyperlink = True
        Me.txtText.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtText.DownArrowDoesDropDown = True
        Me.txtText.ForceWriteable = False
        Me.txtText.HookupCurrencyManagerEvents = True
        Me.txtText.InputKeys = Nothing
        Me.txtText.Location = New System.Drawing.Point(0, 0)
        Me.txtText.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtText.Name = "txtText"
        Me.txtText.Size = New System.Drawing.Size(45, 27)
        Me.txtText.TabIndex = 2
        Me.txtText.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        '
        'TextBoxFieldControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.Controls.Add(Me.txtText)
        Me.Controls.Add(Me.lblLabel)
        Me.Name = "TextBoxFieldControl"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents txtText As NuPicklistControl
End Class
