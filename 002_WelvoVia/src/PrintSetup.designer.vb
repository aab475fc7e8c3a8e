#Region " Namespaces "

Imports System.ComponentModel
Imports System.Windows.Forms

#End Region

Partial Class PrintSetup
    Inherits WelvoVia.BaseDialog

    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cboGraphSize As System.Windows.Forms.ComboBox
    Friend WithEvents optExcel As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtFooterText As System.Windows.Forms.TextBox

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public Sub New(ByVal DashboardGrid As DashboardGrid)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _DashboardGrid = DashboardGrid
    End Sub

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

    Friend WithEvents btnMoveDown As System.Windows.Forms.Button
    Friend WithEvents btnMoveUp As System.Windows.Forms.Button
    Friend WithEvents btnInsertPageBreak As System.Windows.Forms.Button
    Friend WithEvents lstPrint As System.Windows.Forms.ListView
    Friend WithEvents lstControls As System.Windows.Forms.ListView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnPrintPreview As System.Windows.Forms.Button
    Friend WithEvents optPrinter As System.Windows.Forms.RadioButton
    Friend WithEvents optPDF As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkOpenPDF As System.Windows.Forms.CheckBox
    Friend WithEvents ttOpenPDF As System.Windows.Forms.ToolTip
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents optLandscape As System.Windows.Forms.RadioButton
    Friend WithEvents optPortrait As System.Windows.Forms.RadioButton
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtReportTitle As System.Windows.Forms.TextBox
    Friend WithEvents btnTitleFont As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optNone As System.Windows.Forms.RadioButton
    Friend WithEvents optShaded As System.Windows.Forms.RadioButton
    Friend WithEvents optLine As System.Windows.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrintSetup))
        Me.btnMoveDown = New System.Windows.Forms.Button
        Me.btnMoveUp = New System.Windows.Forms.Button
        Me.btnInsertPageBreak = New System.Windows.Forms.Button
        Me.lstPrint = New System.Windows.Forms.ListView
        Me.lstControls = New System.Windows.Forms.ListView
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnPrintPreview = New System.Windows.Forms.Button
        Me.optPrinter = New System.Windows.Forms.RadioButton
        Me.optPDF = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.optExcel = New System.Windows.Forms.RadioButton
        Me.chkOpenPDF = New System.Windows.Forms.CheckBox
        Me.ttOpenPDF = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.optLandscape = New System.Windows.Forms.RadioButton
        Me.optPortrait = New System.Windows.Forms.RadioButton
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtReportTitle = New System.Windows.Forms.TextBox
        Me.btnTitleFont = New System.Windows.Forms.Button
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.optNone = New System.Windows.Forms.RadioButton
        Me.optShaded = New System.Windows.Forms.RadioButton
        Me.optLine = New System.Windows.Forms.RadioButton
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.cboGraphSize = New System.Windows.Forms.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtFooterText = New System.Windows.Forms.TextBox
        Me.Panel2.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.btnPrintPreview)
        Me.Panel2.Location = New System.Drawing.Point(0, 502)
        Me.Panel2.Size = New System.Drawing.Size(584, 32)
        Me.Panel2.Controls.SetChildIndex(Me.btnPrintPreview, 0)
        Me.Panel2.Controls.SetChildIndex(Me.GroupBox1, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Panel2.Controls.SetChildIndex(Me.btnCancel, 0)
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(416, 8)
        Me.btnOK.Size = New System.Drawing.Size(80, 23)
        Me.btnOK.Text = "Print"
        '
        'btnCancel
        '
        Me.btnCancel.Text = "Close"
        '
        'pnlMain
        '
        Me.pnlMain.Controls.Add(Me.txtFooterText)
        Me.pnlMain.Controls.Add(Me.Label5)
        Me.pnlMain.Controls.Add(Me.GroupBox5)
        Me.pnlMain.Controls.Add(Me.GroupBox4)
        Me.pnlMain.Controls.Add(Me.btnTitleFont)
        Me.pnlMain.Controls.Add(Me.txtReportTitle)
        Me.pnlMain.Controls.Add(Me.Label3)
        Me.pnlMain.Controls.Add(Me.GroupBox3)
        Me.pnlMain.Controls.Add(Me.GroupBox2)
        Me.pnlMain.Controls.Add(Me.btnMoveDown)
        Me.pnlMain.Controls.Add(Me.btnMoveUp)
        Me.pnlMain.Controls.Add(Me.btnInsertPageBreak)
        Me.pnlMain.Controls.Add(Me.lstPrint)
        Me.pnlMain.Controls.Add(Me.lstControls)
        Me.pnlMain.Controls.Add(Me.Label2)
        Me.pnlMain.Controls.Add(Me.Label1)
        Me.pnlMain.Controls.Add(Me.btnRemove)
        Me.pnlMain.Controls.Add(Me.btnAdd)
        Me.pnlMain.Size = New System.Drawing.Size(584, 446)
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Image = CType(resources.GetObject("btnMoveDown.Image"), System.Drawing.Image)
        Me.btnMoveDown.Location = New System.Drawing.Point(544, 128)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveDown.TabIndex = 32
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Image = CType(resources.GetObject("btnMoveUp.Image"), System.Drawing.Image)
        Me.btnMoveUp.Location = New System.Drawing.Point(544, 96)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(24, 23)
        Me.btnMoveUp.TabIndex = 31
        '
        'btnInsertPageBreak
        '
        Me.btnInsertPageBreak.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsertPageBreak.Location = New System.Drawing.Point(328, 192)
        Me.btnInsertPageBreak.Name = "btnInsertPageBreak"
        Me.btnInsertPageBreak.Size = New System.Drawing.Size(208, 16)
        Me.btnInsertPageBreak.TabIndex = 30
        Me.btnInsertPageBreak.Text = "Insert &Page Break"
        Me.btnInsertPageBreak.Visible = False
        '
        'lstPrint
        '
        Me.lstPrint.FullRowSelect = True
        Me.lstPrint.Location = New System.Drawing.Point(328, 56)
        Me.lstPrint.Name = "lstPrint"
        Me.lstPrint.Size = New System.Drawing.Size(208, 136)
        Me.lstPrint.TabIndex = 25
        Me.lstPrint.UseCompatibleStateImageBehavior = False
        Me.lstPrint.View = System.Windows.Forms.View.Details
        '
        'lstControls
        '
        Me.lstControls.FullRowSelect = True
        Me.lstControls.Location = New System.Drawing.Point(40, 56)
        Me.lstControls.Name = "lstControls"
        Me.lstControls.Size = New System.Drawing.Size(208, 136)
        Me.lstControls.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.lstControls.TabIndex = 24
        Me.lstControls.UseCompatibleStateImageBehavior = False
        Me.lstControls.View = System.Windows.Forms.View.Details
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(328, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 23)
        Me.Label2.TabIndex = 29
        Me.Label2.Text = "Items that will be printed"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(200, 23)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "Items that can be printed"
        '
        'btnRemove
        '
        Me.btnRemove.Location = New System.Drawing.Point(272, 128)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(32, 24)
        Me.btnRemove.TabIndex = 27
        Me.btnRemove.Text = "<"
        '
        'btnAdd
        '
        Me.btnAdd.Location = New System.Drawing.Point(272, 96)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(32, 24)
        Me.btnAdd.TabIndex = 26
        Me.btnAdd.Text = ">"
        '
        'btnPrintPreview
        '
        Me.btnPrintPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrintPreview.Location = New System.Drawing.Point(336, 8)
        Me.btnPrintPreview.Name = "btnPrintPreview"
        Me.btnPrintPreview.Size = New System.Drawing.Size(80, 23)
        Me.btnPrintPreview.TabIndex = 33
        Me.btnPrintPreview.Text = "Print Preview"
        '
        'optPrinter
        '
        Me.optPrinter.Checked = True
        Me.optPrinter.Location = New System.Drawing.Point(8, 16)
        Me.optPrinter.Name = "optPrinter"
        Me.optPrinter.Size = New System.Drawing.Size(56, 24)
        Me.optPrinter.TabIndex = 33
        Me.optPrinter.TabStop = True
        Me.optPrinter.Text = "Printer"
        '
        'optPDF
        '
        Me.optPDF.Location = New System.Drawing.Point(8, 40)
        Me.optPDF.Name = "optPDF"
        Me.optPDF.Size = New System.Drawing.Size(64, 24)
        Me.optPDF.TabIndex = 34
        Me.optPDF.Text = "PDF"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.optExcel)
        Me.GroupBox2.Controls.Add(Me.chkOpenPDF)
        Me.GroupBox2.Controls.Add(Me.optPrinter)
        Me.GroupBox2.Controls.Add(Me.optPDF)
        Me.GroupBox2.Location = New System.Drawing.Point(328, 216)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(208, 72)
        Me.GroupBox2.TabIndex = 35
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output"
        '
        'optExcel
        '
        Me.optExcel.Location = New System.Drawing.Point(144, 16)
        Me.optExcel.Name = "optExcel"
        Me.optExcel.Size = New System.Drawing.Size(56, 24)
        Me.optExcel.TabIndex = 36
        Me.optExcel.Text = "Excel"
        '
        'chkOpenPDF
        '
        Me.chkOpenPDF.Location = New System.Drawing.Point(64, 40)
        Me.chkOpenPDF.Name = "chkOpenPDF"
        Me.chkOpenPDF.Size = New System.Drawing.Size(80, 24)
        Me.chkOpenPDF.TabIndex = 35
        Me.chkOpenPDF.Text = "Open PDF"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.optLandscape)
        Me.GroupBox3.Controls.Add(Me.optPortrait)
        Me.GroupBox3.Location = New System.Drawing.Point(328, 296)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(208, 66)
        Me.GroupBox3.TabIndex = 36
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Orientation"
        '
        'optLandscape
        '
        Me.optLandscape.Location = New System.Drawing.Point(8, 40)
        Me.optLandscape.Name = "optLandscape"
        Me.optLandscape.Size = New System.Drawing.Size(104, 24)
        Me.optLandscape.TabIndex = 3
        Me.optLandscape.Text = "Landscape"
        '
        'optPortrait
        '
        Me.optPortrait.Location = New System.Drawing.Point(8, 16)
        Me.optPortrait.Name = "optPortrait"
        Me.optPortrait.Size = New System.Drawing.Size(104, 24)
        Me.optPortrait.TabIndex = 2
        Me.optPortrait.Text = "Portrait"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(40, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 23)
        Me.Label3.TabIndex = 37
        Me.Label3.Text = "Report Title"
        '
        'txtReportTitle
        '
        Me.txtReportTitle.Location = New System.Drawing.Point(112, 8)
        Me.txtReportTitle.Name = "txtReportTitle"
        Me.txtReportTitle.Size = New System.Drawing.Size(136, 20)
        Me.txtReportTitle.TabIndex = 38
        '
        'btnTitleFont
        '
        Me.btnTitleFont.Image = CType(resources.GetObject("btnTitleFont.Image"), System.Drawing.Image)
        Me.btnTitleFont.Location = New System.Drawing.Point(248, 8)
        Me.btnTitleFont.Name = "btnTitleFont"
        Me.btnTitleFont.Size = New System.Drawing.Size(24, 23)
        Me.btnTitleFont.TabIndex = 39
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.optNone)
        Me.GroupBox4.Controls.Add(Me.optShaded)
        Me.GroupBox4.Controls.Add(Me.optLine)
        Me.GroupBox4.Location = New System.Drawing.Point(40, 200)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(200, 88)
        Me.GroupBox4.TabIndex = 40
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "List Options - How to Separate lines"
        '
        'optNone
        '
        Me.optNone.AutoSize = True
        Me.optNone.Location = New System.Drawing.Point(6, 14)
        Me.optNone.Name = "optNone"
        Me.optNone.Size = New System.Drawing.Size(51, 17)
        Me.optNone.TabIndex = 2
        Me.optNone.TabStop = True
        Me.optNone.Text = "None"
        Me.optNone.UseVisualStyleBackColor = True
        '
        'optShaded
        '
        Me.optShaded.AutoSize = True
        Me.optShaded.Location = New System.Drawing.Point(6, 60)
        Me.optShaded.Name = "optShaded"
        Me.optShaded.Size = New System.Drawing.Size(62, 17)
        Me.optShaded.TabIndex = 1
        Me.optShaded.TabStop = True
        Me.optShaded.Text = "Shaded"
        Me.optShaded.UseVisualStyleBackColor = True
        '
        'optLine
        '
        Me.optLine.AutoSize = True
        Me.optLine.Location = New System.Drawing.Point(6, 37)
        Me.optLine.Name = "optLine"
        Me.optLine.Size = New System.Drawing.Size(45, 17)
        Me.optLine.TabIndex = 0
        Me.optLine.TabStop = True
        Me.optLine.Text = "Line"
        Me.optLine.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cboGraphSize)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Location = New System.Drawing.Point(40, 296)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(200, 66)
        Me.GroupBox5.TabIndex = 41
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Graph Options"
        '
        'cboGraphSize
        '
        Me.cboGraphSize.FormattingEnabled = True
        Me.cboGraphSize.Items.AddRange(New Object() {"Full Page", "One Half Page", "One Third Page", "One Fourth Page"})
        Me.cboGraphSize.Location = New System.Drawing.Point(9, 32)
        Me.cboGraphSize.Name = "cboGraphSize"
        Me.cboGraphSize.Size = New System.Drawing.Size(185, 21)
        Me.cboGraphSize.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(59, 13)
        Me.Label4.TabIndex = 1
        Me.Label4.Text = "Graph Size"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(40, 379)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(64, 17)
        Me.Label5.TabIndex = 42
        Me.Label5.Text = "Footer Text"
        '
        'txtFooterText
        '
        Me.txtFooterText.Location = New System.Drawing.Point(112, 376)
        Me.txtFooterText.Multiline = True
        Me.txtFooterText.Name = "txtFooterText"
        Me.txtFooterText.Size = New System.Drawing.Size(424, 62)
        Me.txtFooterText.TabIndex = 43
        '
        'PrintSetup
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(584, 534)
        Me.Name = "PrintSetup"
        Me.Text = "Print Setup"
        Me.Title = "Print Setup"
        Me.Panel2.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
