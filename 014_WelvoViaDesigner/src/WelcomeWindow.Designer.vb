<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WelcomeWindow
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
        Me.lblWelcome = New System.Windows.Forms.Label
        Me.chkDoNotShow = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblWelcome
        '
        Me.lblWelcome.Location = New System.Drawing.Point(12, 52)
        Me.lblWelcome.Size = New System.Drawing.Size(396, 120)
        Me.lblWelcome.Text = "WelvoVia Designer adds your own tables to ACT!: define them with Tools > Define Custom Tables, lay out their screens, and find their records on the contact, company and group tabs, in the View and Lookup menus and in the nav bar. The WelvoVia Designer - Manager (Tools menu) holds the tables, screens, calculations and scripts."
        Me.lblWelcome.Name = "lblWelcome"
        '
        'chkDoNotShow
        '
        Me.chkDoNotShow.Location = New System.Drawing.Point(12, 180)
        Me.chkDoNotShow.Size = New System.Drawing.Size(396, 24)
        Me.chkDoNotShow.Text = "Do not show this window again"
        Me.chkDoNotShow.Name = "chkDoNotShow"
        '
        'WelcomeWindow
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 250)
        Me.Controls.Add(Me.chkDoNotShow)
        Me.Controls.Add(Me.lblWelcome)
        Me.ShowCancelButton = False
        Me.Name = "WelcomeWindow"
        Me.Text = "Welcome to WelvoVia Designer"
        Me.Title = "Welcome to WelvoVia Designer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblWelcome As System.Windows.Forms.Label
    Friend WithEvents chkDoNotShow As System.Windows.Forms.CheckBox
End Class
