<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class KPIPropertiesControl
    Inherits BaseDisplayStyleProperties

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(KPIPropertiesControl))
        Me.chkKPIs = New WelvoVia.CheckBoxList
        Me.Label1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'chkKPIs
        '
        Me.chkKPIs.CheckOnClick = True
        Me.chkKPIs.Location = New System.Drawing.Point(8, 0)
        Me.chkKPIs.Name = "chkKPIs"
        Me.chkKPIs.ShowBottomButtons = True
        Me.chkKPIs.ShowTitle = True
        Me.chkKPIs.Size = New System.Drawing.Size(208, 325)
        Me.chkKPIs.Sort = True
        Me.chkKPIs.TabIndex = 1
        Me.chkKPIs.Title = "Available KPIs"
        Me.chkKPIs.TitleBorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chkKPIs.TitleTextAlignment = System.Drawing.ContentAlignment.TopLeft
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(224, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(288, 80)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'KPIPropertiesControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkKPIs)
        Me.Name = "KPIPropertiesControl"
        Me.Size = New System.Drawing.Size(518, 353)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkKPIs As WelvoVia.CheckBoxList
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
