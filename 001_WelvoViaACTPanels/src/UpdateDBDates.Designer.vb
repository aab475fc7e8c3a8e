<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UpdateDBDates
    Inherits WelvoVia.BaseDisplayStyle

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents picSave As System.Windows.Forms.PictureBox
    Friend WithEvents txtIntro As System.Windows.Forms.RichTextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents optNotes As System.Windows.Forms.CheckBox
    Friend WithEvents optHistories As System.Windows.Forms.CheckBox
    Friend WithEvents optOpportunities As System.Windows.Forms.CheckBox
    Friend WithEvents optActivities As System.Windows.Forms.CheckBox
    Friend WithEvents txtDays As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnUpdate As System.Windows.Forms.Button
    Friend WithEvents pbStatus As System.Windows.Forms.ProgressBar
    Friend WithEvents Panel2 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.txtIntro = New System.Windows.Forms.RichTextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.lblStatus = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.optNotes = New System.Windows.Forms.CheckBox
        Me.optHistories = New System.Windows.Forms.CheckBox
        Me.optOpportunities = New System.Windows.Forms.CheckBox
        Me.optActivities = New System.Windows.Forms.CheckBox
        Me.txtDays = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnUpdate = New System.Windows.Forms.Button
        Me.pbStatus = New System.Windows.Forms.ProgressBar
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(73, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(3, 22)
        Me.Panel2.TabIndex = 1
        '
        'txtIntro
        '
        Me.txtIntro.AutoSize = True
        Me.txtIntro.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtIntro.Dock = System.Windows.Forms.DockStyle.Top
        Me.txtIntro.Location = New System.Drawing.Point(0, 0)
        Me.txtIntro.Name = "txtIntro"
        Me.txtIntro.ReadOnly = True
        Me.txtIntro.Size = New System.Drawing.Size(528, 217)
        Me.txtIntro.TabIndex = 13
        Me.txtIntro.Text = ""
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblStatus)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 323)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(528, 16)
        Me.Panel1.TabIndex = 22
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Location = New System.Drawing.Point(72, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(448, 16)
        Me.lblStatus.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 16)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Status"
        '
        'optNotes
        '
        Me.optNotes.Checked = True
        Me.optNotes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optNotes.Location = New System.Drawing.Point(8, 311)
        Me.optNotes.Name = "optNotes"
        Me.optNotes.Size = New System.Drawing.Size(104, 24)
        Me.optNotes.TabIndex = 21
        Me.optNotes.Text = "Notes"
        '
        'optHistories
        '
        Me.optHistories.Checked = True
        Me.optHistories.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optHistories.Location = New System.Drawing.Point(8, 287)
        Me.optHistories.Name = "optHistories"
        Me.optHistories.Size = New System.Drawing.Size(104, 24)
        Me.optHistories.TabIndex = 20
        Me.optHistories.Text = "Histories"
        '
        'optOpportunities
        '
        Me.optOpportunities.Checked = True
        Me.optOpportunities.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optOpportunities.Location = New System.Drawing.Point(8, 263)
        Me.optOpportunities.Name = "optOpportunities"
        Me.optOpportunities.Size = New System.Drawing.Size(104, 24)
        Me.optOpportunities.TabIndex = 19
        Me.optOpportunities.Text = "Opportunities"
        '
        'optActivities
        '
        Me.optActivities.Checked = True
        Me.optActivities.CheckState = System.Windows.Forms.CheckState.Checked
        Me.optActivities.Location = New System.Drawing.Point(8, 239)
        Me.optActivities.Name = "optActivities"
        Me.optActivities.Size = New System.Drawing.Size(104, 24)
        Me.optActivities.TabIndex = 18
        Me.optActivities.Text = "Activities"
        '
        'txtDays
        '
        Me.txtDays.Location = New System.Drawing.Point(232, 223)
        Me.txtDays.Name = "txtDays"
        Me.txtDays.Size = New System.Drawing.Size(24, 20)
        Me.txtDays.TabIndex = 15
        Me.txtDays.Text = "0"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(256, 223)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 23)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "days"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 223)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(232, 23)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "Increases entity dates in the database by"
        '
        'btnUpdate
        '
        Me.btnUpdate.BackColor = System.Drawing.SystemColors.Control
        Me.btnUpdate.Location = New System.Drawing.Point(232, 247)
        Me.btnUpdate.Name = "btnUpdate"
        Me.btnUpdate.Size = New System.Drawing.Size(75, 23)
        Me.btnUpdate.TabIndex = 14
        Me.btnUpdate.Text = "Update"
        Me.btnUpdate.UseVisualStyleBackColor = False
        '
        'pbStatus
        '
        Me.pbStatus.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pbStatus.Location = New System.Drawing.Point(0, 339)
        Me.pbStatus.Name = "pbStatus"
        Me.pbStatus.Size = New System.Drawing.Size(528, 23)
        Me.pbStatus.TabIndex = 23
        '
        'UpdateDBDates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.optNotes)
        Me.Controls.Add(Me.optHistories)
        Me.Controls.Add(Me.optOpportunities)
        Me.Controls.Add(Me.optActivities)
        Me.Controls.Add(Me.txtDays)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnUpdate)
        Me.Controls.Add(Me.txtIntro)
        Me.Controls.Add(Me.pbStatus)
        Me.Name = "UpdateDBDates"
        Me.Size = New System.Drawing.Size(528, 362)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
