<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickDate
    Inherits PopupForm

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
        Me.grpDateFilter = New System.Windows.Forms.GroupBox
        Me.dfFrom = New WelvoVia.DateField
        Me.dfTo = New WelvoVia.DateField
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.btnAllDates = New System.Windows.Forms.Button
        Me.btnToday = New System.Windows.Forms.Button
        Me.btnCurrentWeek = New System.Windows.Forms.Button
        Me.btnLast30Days = New System.Windows.Forms.Button
        Me.btnCurrentMonth = New System.Windows.Forms.Button
        Me.btnNext30Days = New System.Windows.Forms.Button
        Me.Panel1.SuspendLayout()
        Me.grpDateFilter.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.grpDateFilter)
        Me.Panel1.Size = New System.Drawing.Size(250, 297)
        '
        'grpDateFilter
        '
        Me.grpDateFilter.Controls.Add(Me.dfFrom)
        Me.grpDateFilter.Controls.Add(Me.dfTo)
        Me.grpDateFilter.Controls.Add(Me.GroupBox2)
        Me.grpDateFilter.Location = New System.Drawing.Point(10, 10)
        Me.grpDateFilter.Name = "grpDateFilter"
        Me.grpDateFilter.Size = New System.Drawing.Size(228, 277)
        Me.grpDateFilter.TabIndex = 20
        Me.grpDateFilter.TabStop = False
        Me.grpDateFilter.Text = "Date Filter"
        '
        'dfFrom
        '
        Me.dfFrom.Location = New System.Drawing.Point(6, 19)
        Me.dfFrom.Name = "dfFrom"
        Me.dfFrom.Size = New System.Drawing.Size(216, 24)
        Me.dfFrom.TabIndex = 17
        Me.dfFrom.Title = "From"
        '
        'dfTo
        '
        Me.dfTo.Location = New System.Drawing.Point(6, 45)
        Me.dfTo.Name = "dfTo"
        Me.dfTo.Size = New System.Drawing.Size(216, 24)
        Me.dfTo.TabIndex = 18
        Me.dfTo.Title = "To"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.btnAllDates)
        Me.GroupBox2.Controls.Add(Me.btnToday)
        Me.GroupBox2.Controls.Add(Me.btnCurrentWeek)
        Me.GroupBox2.Controls.Add(Me.btnLast30Days)
        Me.GroupBox2.Controls.Add(Me.btnCurrentMonth)
        Me.GroupBox2.Controls.Add(Me.btnNext30Days)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 75)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(197, 195)
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Quick Dates"
        '
        'btnAllDates
        '
        Me.btnAllDates.Location = New System.Drawing.Point(6, 166)
        Me.btnAllDates.Name = "btnAllDates"
        Me.btnAllDates.Size = New System.Drawing.Size(185, 23)
        Me.btnAllDates.TabIndex = 12
        Me.btnAllDates.Text = "20 Year Span"
        Me.btnAllDates.UseVisualStyleBackColor = True
        '
        'btnToday
        '
        Me.btnToday.Location = New System.Drawing.Point(6, 19)
        Me.btnToday.Name = "btnToday"
        Me.btnToday.Size = New System.Drawing.Size(185, 23)
        Me.btnToday.TabIndex = 11
        Me.btnToday.Text = "Today"
        Me.btnToday.UseVisualStyleBackColor = True
        '
        'btnCurrentWeek
        '
        Me.btnCurrentWeek.Location = New System.Drawing.Point(6, 48)
        Me.btnCurrentWeek.Name = "btnCurrentWeek"
        Me.btnCurrentWeek.Size = New System.Drawing.Size(185, 23)
        Me.btnCurrentWeek.TabIndex = 6
        Me.btnCurrentWeek.Text = "Current Week"
        Me.btnCurrentWeek.UseVisualStyleBackColor = True
        '
        'btnLast30Days
        '
        Me.btnLast30Days.Location = New System.Drawing.Point(6, 138)
        Me.btnLast30Days.Name = "btnLast30Days"
        Me.btnLast30Days.Size = New System.Drawing.Size(185, 23)
        Me.btnLast30Days.TabIndex = 9
        Me.btnLast30Days.Text = "Last 30 Days"
        Me.btnLast30Days.UseVisualStyleBackColor = True
        '
        'btnCurrentMonth
        '
        Me.btnCurrentMonth.Location = New System.Drawing.Point(6, 78)
        Me.btnCurrentMonth.Name = "btnCurrentMonth"
        Me.btnCurrentMonth.Size = New System.Drawing.Size(185, 23)
        Me.btnCurrentMonth.TabIndex = 7
        Me.btnCurrentMonth.Text = "Current Month"
        Me.btnCurrentMonth.UseVisualStyleBackColor = True
        '
        'btnNext30Days
        '
        Me.btnNext30Days.Location = New System.Drawing.Point(6, 108)
        Me.btnNext30Days.Name = "btnNext30Days"
        Me.btnNext30Days.Size = New System.Drawing.Size(185, 23)
        Me.btnNext30Days.TabIndex = 8
        Me.btnNext30Days.Text = "Next 30 Days"
        Me.btnNext30Days.UseVisualStyleBackColor = True
        '
        'QuickDate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(250, 297)
        Me.Name = "QuickDate"
        Me.Panel1.ResumeLayout(False)
        Me.grpDateFilter.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpDateFilter As System.Windows.Forms.GroupBox
    Friend WithEvents dfFrom As WelvoVia.DateField
    Friend WithEvents dfTo As WelvoVia.DateField
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents btnAllDates As System.Windows.Forms.Button
    Friend WithEvents btnToday As System.Windows.Forms.Button
    Friend WithEvents btnCurrentWeek As System.Windows.Forms.Button
    Friend WithEvents btnLast30Days As System.Windows.Forms.Button
    Friend WithEvents btnCurrentMonth As System.Windows.Forms.Button
    Friend WithEvents btnNext30Days As System.Windows.Forms.Button
End Class
