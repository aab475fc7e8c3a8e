<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NavBarDesign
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
        Me.components = New System.ComponentModel.Container()
        Me.lstNavBars = New System.Windows.Forms.ListView()
        Me.imgd = New System.Windows.Forms.ImageList(Me.components)
        Me.lstEventlinks = New System.Windows.Forms.ListBox()
        Me.BindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.lblAssignActions = New System.Windows.Forms.Label()
        Me.lblNavBars = New System.Windows.Forms.Label()
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lstNavBars
        '
        Me.lstNavBars.LargeImageList = Me.imgd
        Me.lstNavBars.Location = New System.Drawing.Point(7, 27)
        Me.lstNavBars.Name = "lstNavBars"
        Me.lstNavBars.Size = New System.Drawing.Size(196, 182)
        Me.lstNavBars.SmallImageList = Me.imgd
        Me.lstNavBars.TabIndex = 0
        Me.lstNavBars.UseCompatibleStateImageBehavior = False
        '
        'imgd
        '
        Me.imgd.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.imgd.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgd.TransparentColor = System.Drawing.Color.Transparent
        '
        'lstEventlinks
        '
        Me.lstEventlinks.CausesValidation = False
        Me.lstEventlinks.DataSource = Me.BindingSource1
        Me.lstEventlinks.DisplayMember = "Text"
        Me.lstEventlinks.Location = New System.Drawing.Point(242, 27)
        Me.lstEventlinks.Name = "lstEventlinks"
        Me.lstEventlinks.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstEventlinks.Size = New System.Drawing.Size(194, 186)
        Me.lstEventlinks.TabIndex = 1
        Me.lstEventlinks.ValueMember = "DisplayWhen"
        '
        'BindingSource1
        '
        '
        'lblAssignActions
        '
        Me.lblAssignActions.AutoSize = True
        Me.lblAssignActions.Location = New System.Drawing.Point(239, 11)
        Me.lblAssignActions.Name = "lblAssignActions"
        Me.lblAssignActions.Size = New System.Drawing.Size(143, 13)
        Me.lblAssignActions.TabIndex = 2
        Me.lblAssignActions.Text = "Assign Actions to NavBars..."
        '
        'lblNavBars
        '
        Me.lblNavBars.AutoSize = True
        Me.lblNavBars.Location = New System.Drawing.Point(4, 11)
        Me.lblNavBars.Name = "lblNavBars"
        Me.lblNavBars.Size = New System.Drawing.Size(53, 13)
        Me.lblNavBars.TabIndex = 3
        Me.lblNavBars.Text = "NAv-Bars"
        '
        'NavBarDesign
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(440, 234)
        Me.Controls.Add(Me.lblNavBars)
        Me.Controls.Add(Me.lblAssignActions)
        Me.Controls.Add(Me.lstEventlinks)
        Me.Controls.Add(Me.lstNavBars)
        Me.Name = "NavBarDesign"
        Me.Text = "FrmNavBar"
        CType(Me.BindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstNavBars As System.Windows.Forms.ListView
    Friend WithEvents lstEventlinks As System.Windows.Forms.ListBox
    Friend WithEvents lblAssignActions As System.Windows.Forms.Label
    Friend WithEvents lblNavBars As System.Windows.Forms.Label
    Friend WithEvents imgd As System.Windows.Forms.ImageList
    Friend WithEvents BindingSource1 As System.Windows.Forms.BindingSource
End Class
