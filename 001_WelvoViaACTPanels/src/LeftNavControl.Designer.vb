<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LeftNavControl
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
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.btnRight = New System.Windows.Forms.Button
        Me.btnLeft = New System.Windows.Forms.Button
        Me.lblName = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.Label3 = New System.Windows.Forms.Label
        Me.pnlTrial = New System.Windows.Forms.Panel
        Me.lnkBuyNow = New System.Windows.Forms.LinkLabel
        Me.lblTrial = New System.Windows.Forms.Label
        Me.pnlTrialTitle = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.lnkMore = New System.Windows.Forms.LinkLabel
        Me.lblShortDesc = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.pnlTrial.SuspendLayout()
        Me.pnlTrialTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btnRight)
        Me.Panel1.Controls.Add(Me.btnLeft)
        Me.Panel1.Controls.Add(Me.lblName)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 20)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(148, 29)
        Me.Panel1.TabIndex = 4
        '
        'btnRight
        '
        Me.btnRight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRight.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnRight.Image = My.Resources.Resources.ArrowRight18x18
        Me.btnRight.Location = New System.Drawing.Point(121, 3)
        Me.btnRight.Name = "btnRight"
        Me.btnRight.Size = New System.Drawing.Size(24, 23)
        Me.btnRight.TabIndex = 1
        Me.btnRight.UseVisualStyleBackColor = True
        '
        'btnLeft
        '
        Me.btnLeft.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnLeft.Image = My.Resources.Resources.ArrowLeft18x18
        Me.btnLeft.Location = New System.Drawing.Point(3, 3)
        Me.btnLeft.Name = "btnLeft"
        Me.btnLeft.Size = New System.Drawing.Size(24, 23)
        Me.btnLeft.TabIndex = 0
        Me.btnLeft.UseVisualStyleBackColor = True
        '
        'lblName
        '
        Me.lblName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblName.Location = New System.Drawing.Point(33, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(82, 19)
        Me.lblName.TabIndex = 2
        Me.lblName.Text = "Tips/Tricks"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.Panel4.Controls.Add(Me.Label3)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(148, 20)
        Me.Panel4.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(3, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Tips/Tricks"
        '
        'pnlTrial
        '
        Me.pnlTrial.Controls.Add(Me.lnkBuyNow)
        Me.pnlTrial.Controls.Add(Me.lblTrial)
        Me.pnlTrial.Controls.Add(Me.pnlTrialTitle)
        Me.pnlTrial.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTrial.Location = New System.Drawing.Point(0, 116)
        Me.pnlTrial.Name = "pnlTrial"
        Me.pnlTrial.Size = New System.Drawing.Size(148, 65)
        Me.pnlTrial.TabIndex = 8
        '
        'lnkBuyNow
        '
        Me.lnkBuyNow.AutoSize = True
        Me.lnkBuyNow.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnkBuyNow.Location = New System.Drawing.Point(0, 47)
        Me.lnkBuyNow.Name = "lnkBuyNow"
        Me.lnkBuyNow.Size = New System.Drawing.Size(50, 13)
        Me.lnkBuyNow.TabIndex = 1
        Me.lnkBuyNow.TabStop = True
        Me.lnkBuyNow.Text = "Buy Now"
        '
        'lblTrial
        '
        Me.lblTrial.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTrial.Location = New System.Drawing.Point(0, 20)
        Me.lblTrial.Name = "lblTrial"
        Me.lblTrial.Size = New System.Drawing.Size(148, 27)
        Me.lblTrial.TabIndex = 0
        Me.lblTrial.Text = "You have xx days left in your trial."
        '
        'pnlTrialTitle
        '
        Me.pnlTrialTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(223, Byte), Integer))
        Me.pnlTrialTitle.Controls.Add(Me.Label2)
        Me.pnlTrialTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTrialTitle.Location = New System.Drawing.Point(0, 0)
        Me.pnlTrialTitle.Name = "pnlTrialTitle"
        Me.pnlTrialTitle.Size = New System.Drawing.Size(148, 20)
        Me.pnlTrialTitle.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(3, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Trial Version"
        '
        'lnkMore
        '
        Me.lnkMore.AutoSize = True
        Me.lnkMore.Dock = System.Windows.Forms.DockStyle.Top
        Me.lnkMore.Location = New System.Drawing.Point(0, 103)
        Me.lnkMore.Name = "lnkMore"
        Me.lnkMore.Size = New System.Drawing.Size(40, 13)
        Me.lnkMore.TabIndex = 7
        Me.lnkMore.TabStop = True
        Me.lnkMore.Text = "More..."
        '
        'lblShortDesc
        '
        Me.lblShortDesc.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblShortDesc.Location = New System.Drawing.Point(0, 49)
        Me.lblShortDesc.Name = "lblShortDesc"
        Me.lblShortDesc.Size = New System.Drawing.Size(148, 54)
        Me.lblShortDesc.TabIndex = 6
        Me.lblShortDesc.Text = "ShortDescription"
        '
        'LeftNavControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlTrial)
        Me.Controls.Add(Me.lnkMore)
        Me.Controls.Add(Me.lblShortDesc)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel4)
        Me.MinimumSize = New System.Drawing.Size(60, 0)
        Me.Name = "LeftNavControl"
        Me.Size = New System.Drawing.Size(148, 327)
        Me.Panel1.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.pnlTrial.ResumeLayout(False)
        Me.pnlTrial.PerformLayout()
        Me.pnlTrialTitle.ResumeLayout(False)
        Me.pnlTrialTitle.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnRight As System.Windows.Forms.Button
    Friend WithEvents btnLeft As System.Windows.Forms.Button
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents pnlTrial As System.Windows.Forms.Panel
    Friend WithEvents lnkBuyNow As System.Windows.Forms.LinkLabel
    Friend WithEvents lblTrial As System.Windows.Forms.Label
    Friend WithEvents pnlTrialTitle As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lnkMore As System.Windows.Forms.LinkLabel
    Friend WithEvents lblShortDesc As System.Windows.Forms.Label

End Class
