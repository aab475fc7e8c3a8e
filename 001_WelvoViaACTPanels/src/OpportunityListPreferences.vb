' A preferences form edits the date range, sales process, stage and status filters held by an
' OpportunityInfo object. SetComponent must supply that object before the form loads, because both
' Load and OK read it. Load fills the date-field and process lists, selects the saved values or
' fallbacks, and then builds the stage list. Each process change rebuilds the stages. OK copies
' every control back into the same object.
Imports Act.Framework
Imports Act.Framework.Database
Imports Act.Framework.ComponentModel
Imports Act.Framework.Opportunities
Imports Act.Shared.Log
Public Class OpportunityListPreferences
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private _OpportunityInfo As WelvoVia.ACTPanels.OpportunityInfo
    Private Shadows ReadOnly Property OpportunityInfo() As OpportunityInfo
        Get
            Return _OpportunityInfo
        End Get
    End Property
    ''' <summary>
    ''' The component is stored as-is, and every later access goes through the read-only
    ''' OpportunityInfo property.
    ''' </summary>
    Public Overrides Sub SetComponent(ByVal Component As IDataComponent)
        _OpportunityInfo = Component
    End Sub

    Private Sub OpportunitiesListPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Index As Integer
        cboProcess.Items.Clear()
        cboProcess.Items.AddRange(Globals.ACTApp.StageManager.Processes)

        Dim descs As Act.Framework.ComponentModel.DBFieldDescriptor()
        Dim d As Act.Framework.ComponentModel.DBFieldDescriptor

        descs = Globals.ACTApp.Opportunities.GetFieldDescriptors
        For Each d In descs
            ' Only date and date-time fields are listed, and the one whose display name is exactly
            ' "Date" is skipped.
            If d.ACTFieldType = FieldDataType.cDateOnly OrElse d.ACTFieldType = FieldDataType.cDateTime Then
                If d.DisplayName <> "Date" Then
                    Index = cboDateField.Items.Add(New ACTField(d, Globals.ComponentTypes.Opportunity))
                    ' The saved field is matched by display name, so a renamed field leaves
                    ' nothing selected here.
                    If Me.OpportunityInfo.DateFieldDescriptorName = d.DisplayName Then
                        cboDateField.SelectedIndex = Index
                    End If
                End If
            End If
        Next

        ' When no saved field matched, the item at fixed position 3 is selected instead.
        If cboDateField.SelectedIndex = -1 Then
            cboDateField.SelectedIndex = 3
        End If

        ' The saved text, so that a relative range such as "Last 30 Days" stays relative after OK.
        dfFrom.Text = Me.OpportunityInfo.DateFrom(False)
        dfTo.Text = Me.OpportunityInfo.DateTo(False)

        cboProcess.Text = Me.OpportunityInfo.Process
        ' Picking the first process raises SelectedIndexChanged, which runs LoadStages before the
        ' explicit call below.
        If cboProcess.Text = "" AndAlso cboProcess.Items.Count > 0 Then
            cboProcess.SelectedIndex = 0
        End If

        chkOpen.Checked = Me.OpportunityInfo.ShowOpen
        chkWon.Checked = Me.OpportunityInfo.ShowWon
        chkLost.Checked = Me.OpportunityInfo.ShowLost

        ' With all three statuses off, Open is forced on so that at least one status is shown.
        If Not chkOpen.Checked AndAlso Not chkWon.Checked AndAlso Not chkLost.Checked Then chkOpen.Checked = True

        LoadStages()
    End Sub

    Private Sub LoadStages()
        lstStages.List.Items.Clear()
        ' When no process has a matching name, Index is -1 and the stage list stays empty.
        Dim Index As Integer = FindProcess(cboProcess.Text)
        Dim Process As Act.Framework.Opportunities.Process
        If Index <> -1 Then
            Process = Globals.ACTApp.StageManager.Processes(Index)
            Dim s As Act.Framework.Opportunities.Stage
            For Each s In Process
                lstStages.AddItem(s.Name)
            Next
        End If
        ' The saved stages are re-checked, and if none of them exist in this process, every stage
        ' is selected.
        lstStages.SetChecked((OpportunityInfo.Stages))
        If lstStages.List.CheckedItems.Count = 0 Then
            lstStages.SelectAll()
        End If

    End Sub
    ''' <summary>
    ''' Process names are compared exactly, and the first match's position is returned.
    ''' </summary>
    Private Function FindProcess(ByVal Process As String) As Integer
        Dim Item As Act.Framework.Opportunities.Process
        Dim i As Long
        For i = 0 To Globals.ACTApp.StageManager.Processes.Length - 1
            Item = Globals.ACTApp.StageManager.Processes(i)
            If Item.Name = Process Then
                Return i
            End If
        Next
        Return -1
    End Function

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.OpportunityInfo.SetDateField(cboDateField.SelectedItem)
        Me.OpportunityInfo.DateFrom = dfFrom.Text
        Me.OpportunityInfo.DateTo = dfTo.Text
        Me.OpportunityInfo.Process = cboProcess.Text

        Me.OpportunityInfo.ShowOpen = chkOpen.Checked
        Me.OpportunityInfo.ShowWon = chkWon.Checked
        Me.OpportunityInfo.ShowLost = chkLost.Checked

        Me.OpportunityInfo.Stages = lstStages.GetChecked
    End Sub

    ''' <summary>
    ''' A new process replaces the stage list, while the saved stages are still applied to it.
    ''' </summary>
    Private Sub cboProcess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProcess.SelectedIndexChanged
        LoadStages()
    End Sub
End Class
