<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SelectDashColors
    Inherits WelvoVia.BaseDialog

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
        Me.pnlTitleText = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.pnlColorBottom = New System.Windows.Forms.Panel()
        Me.pnlColorTop = New System.Windows.Forms.Panel()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.colorChooser = New System.Windows.Forms.ColorDialog()
        Me.pnlColorSummary = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(0, 196)
        Me.Panel2.Size = New System.Drawing.Size(409, 32)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(142, 8)
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(222, 8)
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.pnlColorSummary)
        Me.pnlMain.Controls.Add(Me.Label1)
        Me.pnlMain.Controls.Add(Me.pnlTitleText)
        Me.pnlMain.Controls.Add(Me.Label8)
        Me.pnlMain.Controls.Add(Me.pnlPreview)
        Me.pnlMain.Controls.Add(Me.pnlColorBottom)
        Me.pnlMain.Controls.Add(Me.pnlColorTop)
        Me.pnlMain.Controls.Add(Me.Label5)
        Me.pnlMain.Controls.Add(Me.Label6)
        Me.pnlMain.Controls.Add(Me.Label7)
        Me.pnlMain.Size = New System.Drawing.Size(409, 140)
        '
        'pnlTitleText
        '
        Me.pnlTitleText.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlTitleText.Location = New System.Drawing.Point(289, 49)
        Me.pnlTitleText.Name = "pnlTitleText"
        Me.pnlTitleText.Size = New System.Drawing.Size(20, 20)
        Me.pnlTitleText.TabIndex = 25
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(217, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 23)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Text Color"
        '
        'pnlPreview
        '
        Me.pnlPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlPreview.Controls.Add(Me.Label9)
        Me.pnlPreview.Location = New System.Drawing.Point(217, 73)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(92, 20)
        Me.pnlPreview.TabIndex = 27
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label9.Location = New System.Drawing.Point(0, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(90, 18)
        Me.Label9.TabIndex = 0
        Me.Label9.Text = "Preview"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pnlColorBottom
        '
        Me.pnlColorBottom.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlColorBottom.Location = New System.Drawing.Point(177, 73)
        Me.pnlColorBottom.Name = "pnlColorBottom"
        Me.pnlColorBottom.Size = New System.Drawing.Size(20, 20)
        Me.pnlColorBottom.TabIndex = 21
        '
        'pnlColorTop
        '
        Me.pnlColorTop.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlColorTop.Location = New System.Drawing.Point(177, 49)
        Me.pnlColorTop.Name = "pnlColorTop"
        Me.pnlColorTop.Size = New System.Drawing.Size(20, 20)
        Me.pnlColorTop.TabIndex = 20
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(89, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 23)
        Me.Label5.TabIndex = 22
        Me.Label5.Text = "Top Color"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(89, 73)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 23)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Bottom Color"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(97, 30)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(120, 16)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "Panel TitleBar Colors"
        '
        'pnlColorSummary
        '
        Me.pnlColorSummary.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlColorSummary.Location = New System.Drawing.Point(177, 96)
        Me.pnlColorSummary.Name = "pnlColorSummary"
        Me.pnlColorSummary.Size = New System.Drawing.Size(20, 20)
        Me.pnlColorSummary.TabIndex = 28
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(89, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 23)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Summary Color"
        '
        'SelectDashColors
        '
        Me.ClientSize = New System.Drawing.Size(409, 228)
        Me.Name = "SelectDashColors"
        Me.Text = "Select Colors"
        Me.Title = "Select Colors"
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlTitleText As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents pnlPreview As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents pnlColorBottom As System.Windows.Forms.Panel
    Friend WithEvents pnlColorTop As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents colorChooser As System.Windows.Forms.ColorDialog
    Friend WithEvents pnlColorSummary As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
