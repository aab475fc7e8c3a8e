<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CheckBoxList
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Friend WithEvents lstList As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents pnlBottomButtons As System.Windows.Forms.Panel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstList = New System.Windows.Forms.CheckedListBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlBottomButtons = New System.Windows.Forms.Panel()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.pnlBottomButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstList
        '
        Me.lstList.CheckOnClick = True
        Me.lstList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstList.HorizontalScrollbar = True
        Me.lstList.Location = New System.Drawing.Point(0, 16)
        Me.lstList.Name = "lstList"
        Me.lstList.Size = New System.Drawing.Size(208, 124)
        Me.lstList.TabIndex = 100
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(208, 16)
        Me.lblTitle.TabIndex = 1000
        Me.lblTitle.Text = "Title"
        '
        'pnlBottomButtons
        '
        Me.pnlBottomButtons.Controls.Add(Me.btnClearAll)
        Me.pnlBottomButtons.Controls.Add(Me.btnSelectAll)
        Me.pnlBottomButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottomButtons.Location = New System.Drawing.Point(0, 140)
        Me.pnlBottomButtons.Name = "pnlBottomButtons"
        Me.pnlBottomButtons.Size = New System.Drawing.Size(208, 20)
        Me.pnlBottomButtons.TabIndex = 2
        '
        'btnClearAll
        '
        Me.btnClearAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnClearAll.Location = New System.Drawing.Point(104, 0)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(104, 20)
        Me.btnClearAll.TabIndex = 102
        Me.btnClearAll.Text = "Clear All"
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnSelectAll.Location = New System.Drawing.Point(0, 0)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(104, 20)
        Me.btnSelectAll.TabIndex = 101
        Me.btnSelectAll.Text = "Select All"
        '
        'CheckBoxList
        '
        Me.Controls.Add(Me.lstList)
        Me.Controls.Add(Me.pnlBottomButtons)
        Me.Controls.Add(Me.lblTitle)
        Me.Name = "CheckBoxList"
        Me.Size = New System.Drawing.Size(208, 160)
        Me.pnlBottomButtons.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
