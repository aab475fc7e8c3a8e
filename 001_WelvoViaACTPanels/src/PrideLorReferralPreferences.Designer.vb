<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PrideLorReferralPreferences
    Inherits BaseComponentProperties

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dfFrom As WelvoVia.DateField
    Friend WithEvents dfTo As WelvoVia.DateField

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dfFrom = New WelvoVia.DateField
        Me.dfTo = New WelvoVia.DateField
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 277)
        Me.Panel2.Size = New System.Drawing.Size(474, 32)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(312, 8)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(392, 8)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.dfTo)
        Me.pnlMain.Controls.Add(Me.dfFrom)
        Me.pnlMain.Size = New System.Drawing.Size(474, 221)
        '
        'GroupBox1
        '
        Me.GroupBox1.Size = New System.Drawing.Size(460, 1)
        '
        'dfFrom
        '
        Me.dfFrom.Location = New System.Drawing.Point(8, 8)
        Me.dfFrom.Name = "dfFrom"
        Me.dfFrom.Size = New System.Drawing.Size(216, 24)
        Me.dfFrom.TabIndex = 31
        Me.dfFrom.Title = "From"
        '
        'dfTo
        '
        Me.dfTo.Location = New System.Drawing.Point(8, 32)
        Me.dfTo.Name = "dfTo"
        Me.dfTo.Size = New System.Drawing.Size(216, 24)
        Me.dfTo.TabIndex = 32
        Me.dfTo.Title = "To"
        '
        'PrideLorReferralPreferences
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(474, 309)
        Me.Name = "PrideLorReferralPreferences"
        Me.Text = "Referrals Preferences"
        Me.Title = "Referrals Preferences"
        Me.TopMost = True
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
