''' <summary>
''' Edits a HistoryInfo filter for a history list. SetComponent must supply that object before the
''' form loads, because Load reads its saved date field, date range, regarding text and types into
''' the controls. The date combo lists the history date and date-time fields, except "Date". Only
''' the OK handler writes the control values back into the same object.
''' </summary>
Public Class HistoryListPreferences

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private _HistoryInfo As HistoryInfo


    Private ReadOnly Property HistoryInfo() As HistoryInfo
        Get
            Return _HistoryInfo
        End Get
    End Property

    ''' <summary>
    ''' The cast throws InvalidCastException if the component is not a HistoryInfo.
    ''' </summary>
    Public Overrides Sub SetComponent(ByVal Component As IDataComponent)
        _HistoryInfo = DirectCast(Component, HistoryInfo)
    End Sub

    Private Sub HistoryListPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I As Int32
        Dim Desc As Act.Framework.Histories.HistoryFieldDescriptor
        For Each Desc In Globals.ACTApp.Histories.GetFieldDescriptors
            If Desc.ACTFieldType = Act.Framework.Database.FieldDataType.DateField OrElse Desc.ACTFieldType = Act.Framework.Database.FieldDataType.DateTime Then
                ' "Date" is skipped, so it cannot be selected even if it was saved as the date
                ' field.
                If Desc.DisplayName <> "Date" Then
                    I = cboDateField.Items.Add(New ACTField(Desc, Globals.ComponentTypes.History))
                    ' If several fields share the saved display name, the last one added stays
                    ' selected.
                    If Me.HistoryInfo.DateFieldDescriptorName = Desc.DisplayName Then
                        cboDateField.SelectedIndex = I
                    End If
                End If
            End If
        Next
        ' With no saved match, the second entry is selected, or the first when only one date
        ' field is listed.
        If cboDateField.SelectedIndex = -1 Then cboDateField.SelectedIndex = Math.Min(1, cboDateField.Items.Count - 1)
        ' The saved text, so that a relative range such as "Last 30 Days" stays relative after OK.
        dfFrom.Text = Me.HistoryInfo.DateFrom(False)
        dfTo.Text = Me.HistoryInfo.DateTo(False)
        txtRegardings.Text = Me.HistoryInfo.Regardings
        LoadCheckboxFilters()
    End Sub

    Private Sub LoadCheckboxFilters()
        Dim HistoryType As Act.Framework.Histories.HistoryType

        cblHistoryTypes.List.Items.Clear()
        For Each HistoryType In Globals.ACTApp.Histories.GetHistoryTypes
            cblHistoryTypes.AddItem(HistoryType.Name)
        Next

        ' If the saved list is empty, or none of its names are history types any more, nothing
        ' gets checked, so the defaults below apply.
        cblHistoryTypes.SetChecked(Me.HistoryInfo.Types)
        If cblHistoryTypes.List.CheckedItems.Count = 0 Then
            cblHistoryTypes.SetChecked(New String() {"Call Completed", "Meeting Held", "To-do Done", "E-mail Sent", "New Opportunity"})
        End If
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' With no eligible date fields the combo stays empty, its index stays -1, and Nothing is
        ' passed here.
        Me.HistoryInfo.SetDateField(DirectCast(cboDateField.SelectedItem, ACTField))
        Me.HistoryInfo.DateFrom = dfFrom.Text
        Me.HistoryInfo.DateTo = dfTo.Text
        ' Replaces the saved types with exactly the names checked now.
        Me.HistoryInfo.Types = cblHistoryTypes.GetChecked
        Me.HistoryInfo.Regardings = txtRegardings.Text
    End Sub


    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        ' Describes the semicolon-separated format that txtRegardings is saved with.
        MsgBox("Type in a value to see only the histories where the regarding field is equal to what you typed in.  If you want to only see histories where the regarding field is equal to Cold Call, then type Cold Call into the box.  If you want to only see histories where the regarding field is equal to Cold Call or Follow-up Meeting, then type, Cold Call;Follow-up Meeting.  Leave the box blank to see all histories.", MsgBoxStyle.Information, "More Information")
    End Sub

End Class
