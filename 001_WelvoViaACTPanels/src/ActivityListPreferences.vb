' Lets the user edit the filters an activity list uses: dates, regarding text, cleared status,
' priorities, types and whether to show all contacts. SetComponent stores the activity info; the
' Load handler then copies its values into the controls, and the OK handler writes the controls
' back to it. SetComponent must run before the form loads, since Load reads through the stored
' info.
Imports Act.Framework.Synchronization
Public Class ActivityListPreferences
    Inherits BaseComponentProperties

#Region " Overrides "

    Private _ActivityInfo As ActivityInfo

#End Region

#Region " Windows Form Designer generated code "

    Public Sub New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

#End Region

    Private ReadOnly Property ActivityInfo() As ActivityInfo
        Get
            Return _ActivityInfo
        End Get
    End Property

    Public Overrides Sub SetComponent(ByVal Component As IDataComponent)
        ' There is no explicit cast, so the component passed in is expected to be an ActivityInfo.
        _ActivityInfo = Component

    End Sub

    Private Sub ActivitiesListPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The saved text, so that a relative range such as "Last 30 Days" stays relative after OK.
        dfFrom.Text = Me.ActivityInfo.DateFrom(False)
        dfTo.Text = Me.ActivityInfo.DateTo(False)
        txtRegardings.Text = Me.ActivityInfo.Regardings
        optCleared.Checked = ActivityInfo.ShowCleared
        optUnCleared.Checked = Not ActivityInfo.ShowCleared
        ' This is set after the Cleared and UnCleared options, so a saved "Both" status overrides
        ' what ShowCleared chose.
        optBoth.Checked = (ActivityInfo.Status = "Both")
        ' The checkbox is the inverse of ShowActivitiesForGroup, and OK writes it back inverted
        ' too.
        chkShowForAllContacts.Checked = Not ActivityInfo.ShowActivitiesForGroup
        LoadCheckboxFilters()
    End Sub

    Private Sub LoadCheckboxFilters()
        cblPriority.List.Items.Clear()
        For Each o As Act.Framework.Activities.ActivityPriority In ACTApp.Activities.GetActivityPriorities(True)
            cblPriority.AddItem(o.Name)
        Next
        cblPriority.SetChecked(ActivityInfo.Priorities)
        ' If no saved priority matches a listed one, or none are saved, every priority is checked.
        ' An empty filter therefore shows as all.
        If cblPriority.List.CheckedItems.Count = 0 Then cblPriority.SelectAll()
        cblActivityTypes.List.Items.Clear()
        For Each o As Act.Framework.Activities.ActivityType In ACTApp.Activities.GetActivityTypes
            cblActivityTypes.AddItem(o.Name)
        Next
        cblActivityTypes.SetChecked(ActivityInfo.Types)
        If cblActivityTypes.List.CheckedItems.Count = 0 Then cblActivityTypes.SelectAll()
    End Sub

    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click

        ActivityInfo.DateFrom = dfFrom.Text
        ActivityInfo.DateTo = dfTo.Text
        ' Cleared wins, then Both, and otherwise UnCleared. For example, with only Both checked
        ' this gives "Both".
        ActivityInfo.Status = IIf(optCleared.Checked, "Cleared", IIf(optBoth.Checked, "Both", "UnCleared"))
        ActivityInfo.Regardings = txtRegardings.Text
        ActivityInfo.Priorities = cblPriority.GetChecked
        ActivityInfo.Types = cblActivityTypes.GetChecked
        ActivityInfo.ShowActivitiesForGroup = Not chkShowForAllContacts.Checked

    End Sub

    Private Sub Label1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label1.Click
        MsgBox("Type in a value to see only the activities where the regarding field is equal to what you typed in.  If you want to only see activities where the regarding field is equal to Cold Call, then type Cold Call into the box.  If you want to only see activities where the regarding field is equal to Cold Call or Follow-up Meeting, then type, Cold Call;Follow-up Meeting.  Leave the box blank to see all activities.", MsgBoxStyle.Information, "More Information")
    End Sub
End Class
