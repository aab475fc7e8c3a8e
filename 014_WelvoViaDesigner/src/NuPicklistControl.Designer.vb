Partial Public Class NuPicklistControl
    Inherits Act.UI.PickList.BasePickListControl

    Private components As System.ComponentModel.IContainer

    ' Overrides dispose so this cleaning up varios references and makes debugging easier
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not BaseCurrencyManager Is Nothing Then
                RemoveHandler BaseCurrencyManager.PositionChanged, New System.EventHandler(AddressOf PositionChanged)
                If Not DatePickerControl Is Nothing Then
                    RemoveHandler DatePickerControl.LostFocus, New System.EventHandler(AddressOf combobox_TextBoxLostFocus)
                End If
                BaseCurrencyManager = Nothing
            End If
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.comboBox = New WelvoVia.Designer.GComboBox
        Me.autoCompleteEnabler = New Act.Shared.Windows.Forms.AutoCompleteEnabler(Me.components)
        Me.hyperlinkTimer = New System.Windows.Forms.Timer(Me.components)
        Me.phoneButton = New System.Windows.Forms.Button
        CType(Me.comboBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'comboBox
        '
        Me.comboBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.comboBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.comboBox.DropDownSize = New System.Drawing.Size(136, 32)
        Me.comboBox.EmbeddedControl = Nothing
        Me.comboBox.Location = New System.Drawing.Point(0, 0)
        Me.comboBox.Name = "comboBox"
        Me.comboBox.SelectionStart = 0
        Me.comboBox.TabIndex = 0

        AddHandler comboBox.BeforeDropDown, AddressOf comboBox_BeforeDropDownLocalBefore
        AddHandler comboBox.BeforeDropDown, AddressOf comboBox_BeforeDropDown
        AddHandler comboBox.BeforeDropDown, AddressOf comboBox_BeforeDropDownLocal
        AddHandler comboBox.AfterCloseUp, AddressOf comboBox_AfterCloseUp

        AddHandler DirectCast(Me.comboBox, GComboBox).TextBoxChanged, AddressOf combobox_textchanged
        AddHandler DirectCast(Me.comboBox, GComboBox).TextBoxLostFocus, AddressOf combobox_TextBoxLostFocus
        '
        'autoCompleteEnabler
        '
        Me.autoCompleteEnabler.FilterCallback = Nothing
        Me.autoCompleteEnabler.Options = Act.Shared.Windows.Forms.AUTOCOMPLETEOPTIONS.APPEND_COMPLETION
        Me.autoCompleteEnabler.Prefix = Nothing
        Me.autoCompleteEnabler.Target = Nothing
        '
        'hyperlinkTimer
        '
        Me.hyperlinkTimer.Interval = 2000
        AddHandler Me.hyperlinkTimer.Tick, AddressOf Me.hyperlinkTimer_Tick
        '
        'phoneButton
        '
        Me.phoneButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.phoneButton.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.phoneButton.Location = New System.Drawing.Point(129, 0)
        Me.phoneButton.Name = "phoneButton"
        Me.phoneButton.Size = New System.Drawing.Size(23, 21)
        Me.phoneButton.TabIndex = 8
        Me.phoneButton.TabStop = False
        Me.phoneButton.Text = "..."
        Me.phoneButton.Visible = False
        AddHandler Me.phoneButton.Click, AddressOf Me.phoneButton_Click
        '
        'NuPicklistControl
        '
        Me.Controls.Add(Me.comboBox)
        Me.Controls.Add(Me.phoneButton)
        Me.Name = "NuPicklistControl"
        Me.Size = New System.Drawing.Size(150, 21)
        Me.BackColor = System.Drawing.SystemColors.Window
        CType(Me.comboBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
