Public Class NoteListPreferences

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private _NoteInfo As NoteInfo

    Private ReadOnly Property NoteInfo() As NoteInfo
        Get
            Return _NoteInfo
        End Get
    End Property

    ''' <summary>
    ''' Must run before the form loads, because the Load handler reads NoteInfo.
    ''' </summary>
    Public Overrides Sub SetComponent(ByVal Component As IDataComponent)
        _NoteInfo = DirectCast(Component, NoteInfo)
    End Sub

    Private Sub ActivitiesGraphPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim I As Int32
        Dim Desc As Act.Framework.Notes.NoteFieldDescriptor
        For Each Desc In Globals.ACTApp.Notes.GetFieldDescriptors
            If Desc.ACTFieldType = Act.Framework.Database.FieldDataType.DateField OrElse Desc.ACTFieldType = Act.Framework.Database.FieldDataType.DateTime Then
                If Desc.DisplayName <> "Date" Then
                    I = cboDateField.Items.Add(New ACTField(Desc, Globals.ComponentTypes.Note))
                    If Me.NoteInfo.DateFieldDescriptorName = Desc.DisplayName Then
                        cboDateField.SelectedIndex = I
                    End If
                End If
            End If
        Next
        ' Falls back to the second entry, or to the first when only one date field other than
        ' "Date" is listed.
        If cboDateField.SelectedIndex = -1 Then cboDateField.SelectedIndex = Math.Min(1, cboDateField.Items.Count - 1)
        ' The saved text, so that a relative range such as "Last 30 Days" stays relative after OK.
        dfFrom.Text = Me.NoteInfo.DateFrom(False)
        ' An empty saved range defaults to the last and next 30 days, and OK then saves these
        ' defaults.
        If dfFrom.Text = "" Then dfFrom.Text = "Last 30 Days"
        dfTo.Text = Me.NoteInfo.DateTo(False)
        If dfTo.Text = "" Then dfTo.Text = "Next 30 Days"
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.NoteInfo.SetDateField(DirectCast(cboDateField.SelectedItem, ACTField))
        Me.NoteInfo.DateFrom = dfFrom.Text
        Me.NoteInfo.DateTo = dfTo.Text
    End Sub

End Class
