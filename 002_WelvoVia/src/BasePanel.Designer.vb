<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasePanel
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Me.lblOptionsText1 = New System.Windows.Forms.Label()
        Me.pnlOptionsText = New System.Windows.Forms.Panel()
        Me.pnlLine = New System.Windows.Forms.Panel()
        Me.lblName = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.lblFooterText = New System.Windows.Forms.Label()
        Me.pbLoading = New System.Windows.Forms.ProgressBar()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblRightHeaderText = New System.Windows.Forms.Label()
        Me.picAlwaysOnTop = New System.Windows.Forms.PictureBox()
        Me.picPreferences = New System.Windows.Forms.PictureBox()
        Me.picFloat = New System.Windows.Forms.PictureBox()
        Me.picClose = New System.Windows.Forms.PictureBox()
        Me.picSelectPanel = New System.Windows.Forms.PictureBox()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.Panel1.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picAlwaysOnTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPreferences, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFloat, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSelectPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblOptionsText1
        '
        Me.lblOptionsText1.AutoSize = True
        Me.lblOptionsText1.BackColor = System.Drawing.Color.Transparent
        Me.lblOptionsText1.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblOptionsText1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOptionsText1.Location = New System.Drawing.Point(580, 0)
        Me.lblOptionsText1.Name = "lblOptionsText1"
        Me.lblOptionsText1.Size = New System.Drawing.Size(0, 13)
        Me.lblOptionsText1.TabIndex = 1
        Me.lblOptionsText1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'pnlOptionsText
        '
        Me.pnlOptionsText.BackColor = System.Drawing.Color.Transparent
        Me.pnlOptionsText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlOptionsText.Location = New System.Drawing.Point(19, 26)
        Me.pnlOptionsText.Name = "pnlOptionsText"
        Me.pnlOptionsText.Size = New System.Drawing.Size(561, 0)
        Me.pnlOptionsText.TabIndex = 2
        '
        'pnlLine
        '
        Me.pnlLine.BackColor = System.Drawing.Color.Blue
        Me.pnlLine.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlLine.Location = New System.Drawing.Point(0, 26)
        Me.pnlLine.Name = "pnlLine"
        Me.pnlLine.Size = New System.Drawing.Size(594, 2)
        Me.pnlLine.TabIndex = 1
        '
        'lblName
        '
        Me.lblName.AllowDrop = True
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblName.Location = New System.Drawing.Point(76, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(485, 26)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "Title"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.pnlMain)
        Me.Panel1.Controls.Add(Me.pnlFooter)
        Me.Panel1.Controls.Add(Me.pnlHeader)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(594, 378)
        Me.Panel1.TabIndex = 3
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 28)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(594, 311)
        Me.pnlMain.TabIndex = 9
        '
        'pnlFooter
        '
        Me.pnlFooter.AutoSize = True
        Me.pnlFooter.BackColor = System.Drawing.Color.Transparent
        Me.pnlFooter.Controls.Add(Me.lblFooterText)
        Me.pnlFooter.Controls.Add(Me.pbLoading)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 339)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(594, 39)
        Me.pnlFooter.TabIndex = 2
        Me.pnlFooter.Visible = False
        '
        'lblFooterText
        '
        Me.lblFooterText.BackColor = System.Drawing.Color.White
        Me.lblFooterText.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblFooterText.Location = New System.Drawing.Point(0, 0)
        Me.lblFooterText.Name = "lblFooterText"
        Me.lblFooterText.Size = New System.Drawing.Size(594, 16)
        Me.lblFooterText.TabIndex = 1
        '
        'pbLoading
        '
        Me.pbLoading.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pbLoading.Location = New System.Drawing.Point(0, 16)
        Me.pbLoading.Name = "pbLoading"
        Me.pbLoading.Size = New System.Drawing.Size(594, 23)
        Me.pbLoading.TabIndex = 0
        Me.pbLoading.Visible = False
        '
        'pnlHeader
        '
        Me.pnlHeader.Controls.Add(Me.lblName)
        Me.pnlHeader.Controls.Add(Me.lblRightHeaderText)
        Me.pnlHeader.Controls.Add(Me.picAlwaysOnTop)
        Me.pnlHeader.Controls.Add(Me.picPreferences)
        Me.pnlHeader.Controls.Add(Me.picFloat)
        Me.pnlHeader.Controls.Add(Me.lblOptionsText1)
        Me.pnlHeader.Controls.Add(Me.pnlOptionsText)
        Me.pnlHeader.Controls.Add(Me.picClose)
        Me.pnlHeader.Controls.Add(Me.picSelectPanel)
        Me.pnlHeader.Controls.Add(Me.pnlLine)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(594, 28)
        Me.pnlHeader.TabIndex = 8
        '
        'lblRightHeaderText
        '
        Me.lblRightHeaderText.AutoSize = True
        Me.lblRightHeaderText.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblRightHeaderText.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRightHeaderText.Location = New System.Drawing.Point(561, 0)
        Me.lblRightHeaderText.Name = "lblRightHeaderText"
        Me.lblRightHeaderText.Size = New System.Drawing.Size(19, 13)
        Me.lblRightHeaderText.TabIndex = 6
        Me.lblRightHeaderText.Text = "    "
        '
        'picAlwaysOnTop
        '
        Me.picAlwaysOnTop.Dock = System.Windows.Forms.DockStyle.Left
        Me.picAlwaysOnTop.Image = My.Resources.Resources.pin2
        Me.picAlwaysOnTop.InitialImage = Nothing
        Me.picAlwaysOnTop.Location = New System.Drawing.Point(57, 0)
        Me.picAlwaysOnTop.Name = "picAlwaysOnTop"
        Me.picAlwaysOnTop.Size = New System.Drawing.Size(19, 26)
        Me.picAlwaysOnTop.TabIndex = 2
        Me.picAlwaysOnTop.TabStop = False
        Me.picAlwaysOnTop.Visible = False
        '
        'picPreferences
        '
        Me.picPreferences.Dock = System.Windows.Forms.DockStyle.Left
        Me.picPreferences.Image = My.Resources.Resources.Preferences
        Me.picPreferences.Location = New System.Drawing.Point(38, 0)
        Me.picPreferences.Name = "picPreferences"
        Me.picPreferences.Size = New System.Drawing.Size(19, 26)
        Me.picPreferences.TabIndex = 5
        Me.picPreferences.TabStop = False
        Me.picPreferences.Visible = False
        '
        'picFloat
        '
        Me.picFloat.Dock = System.Windows.Forms.DockStyle.Left
        Me.picFloat.Image = My.Resources.Resources.WindowFullScreen
        Me.picFloat.Location = New System.Drawing.Point(19, 0)
        Me.picFloat.Name = "picFloat"
        Me.picFloat.Size = New System.Drawing.Size(19, 26)
        Me.picFloat.TabIndex = 0
        Me.picFloat.TabStop = False
        Me.picFloat.Visible = False
        '
        'picClose
        '
        Me.picClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.picClose.Image = My.Resources.Resources.CloseButton
        Me.picClose.Location = New System.Drawing.Point(580, 0)
        Me.picClose.Name = "picClose"
        Me.picClose.Size = New System.Drawing.Size(14, 26)
        Me.picClose.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picClose.TabIndex = 0
        Me.picClose.TabStop = False
        '
        'picSelectPanel
        '
        Me.picSelectPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.picSelectPanel.Image = My.Resources.Resources.SelectPanel
        Me.picSelectPanel.Location = New System.Drawing.Point(0, 0)
        Me.picSelectPanel.Name = "picSelectPanel"
        Me.picSelectPanel.Size = New System.Drawing.Size(19, 26)
        Me.picSelectPanel.TabIndex = 0
        Me.picSelectPanel.TabStop = False
        '
        'BasePanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "BasePanel"
        Me.Size = New System.Drawing.Size(594, 378)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picAlwaysOnTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPreferences, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFloat, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picClose, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSelectPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents picFloat As System.Windows.Forms.PictureBox
    Protected WithEvents lblOptionsText1 As System.Windows.Forms.Label
    Friend WithEvents pnlOptionsText As System.Windows.Forms.Panel
    Friend WithEvents picClose As System.Windows.Forms.PictureBox
    Protected WithEvents picSelectPanel As System.Windows.Forms.PictureBox
    Friend WithEvents pnlLine As System.Windows.Forms.Panel
    Protected WithEvents picPreferences As System.Windows.Forms.PictureBox
    Protected WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Protected WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents lblFooterText As System.Windows.Forms.Label
    Protected WithEvents pbLoading As System.Windows.Forms.ProgressBar
    Public WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents picAlwaysOnTop As System.Windows.Forms.PictureBox
    Protected WithEvents lblRightHeaderText As System.Windows.Forms.Label
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
End Class
