<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DashboardForm
    Inherits System.Windows.Forms.Form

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
        Me.Dashboard1 = New WelvoVia.Dashboard
        Me.SuspendLayout()
        '
        'Dashboard1
        '
        Me.Dashboard1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Dashboard1.LastOpenedDash = Nothing
        Me.Dashboard1.Location = New System.Drawing.Point(0, 0)
        Me.Dashboard1.Name = "Dashboard1"
        Me.Dashboard1.RefreshInterval = 0
        Me.Dashboard1.Size = New System.Drawing.Size(640, 425)
        Me.Dashboard1.StartupDash = "Last"
        Me.Dashboard1.StatusText = ""
        Me.Dashboard1.TabIndex = 0
        Me.Dashboard1.Title = "New Dashboard"
        '
        'DashboardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(640, 425)
        Me.Controls.Add(Me.Dashboard1)
        Me.Name = "DashboardForm"
        Me.Text = "Dashboard"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Dashboard1 As WelvoVia.Dashboard
End Class
