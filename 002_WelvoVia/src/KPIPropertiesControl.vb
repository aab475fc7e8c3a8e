''' <summary>
''' Shows the KPIs of a data component as a checklist, checks the ones the parent KPI control
''' already holds, and writes the checked set back to that control when this panel is detached from
''' its parent. Component must be set before LoadItems runs. SelectedKPIs maps checked names to the
''' parent control's KPI objects where it can, otherwise to the component's.
''' </summary>
Public Class KPIPropertiesControl
    Inherits BaseDisplayStyleProperties

    Public Sub New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal ParentControl As UltraKPIControl, ByVal Component As IDataComponent)
        InitializeComponent()
        _ParentControl = ParentControl
        _Component = Component
    End Sub

    Private _Component As IDataComponent
    Public Property Component() As IDataComponent
        Get
            Return _Component
        End Get
        Set(ByVal value As IDataComponent)
            _Component = value
        End Set
    End Property

    Private _ParentControl As UltraKPIControl
    Public ReadOnly Property ParentControl() As UltraKPIControl
        Get
            Return _ParentControl
        End Get
    End Property
    Public Sub LoadItems()
        For Each item As KPI In Component.KPIs
            chkKPIs.AddItem(item.Name)
        Next
        ' Without a parent control, nothing is pre-checked.
        If ParentControl IsNot Nothing Then
            Me.SelectedKPIs = ParentControl.KPIs
        End If
    End Sub
    Public Property SelectedKPIs() As List(Of KPI)
        Get
            Dim count As Integer = 0
            Dim ret As New List(Of KPI)
            ' Matching is by name only, so a name that appears twice in either list adds more than
            ' one entry.
            For Each item As String In chkKPIs.List.CheckedItems
                For Each chartKey As KPI In Component.KPIs
                    If item = chartKey.Name Then
                        Dim found As Boolean = False
                        ' When the parent already has a KPI with this name, its own instance is
                        ' returned instead of the component's.
                        For Each chartDataSource As KPI In ParentControl.KPIs
                            If chartKey.Name = chartDataSource.Name Then
                                count += 1
                                found = True
                                ret.Add(chartDataSource)
                            End If
                        Next
                        If Not found Then
                            ret.Add(chartKey)
                        End If
                    End If
                Next
            Next

            ' If every checked name matched a parent KPI and the counts agree (for example, 3
            ' parent KPIs and 3 checked), the parent's list itself is returned and no change is
            ' flagged.
            If count = ParentControl.KPIs.Count AndAlso count = chkKPIs.List.CheckedItems.Count Then
                Return ParentControl.KPIs
            End If
            ' Reached for any other selection, including one with fewer checked items than the
            ' parent holds.
            SetHasChanged(True)
            Return ret
        End Get
        Set(ByVal value As List(Of KPI))
            Dim list As New ArrayList
            For Each ds As KPI In value
                list.Add(ds.Name)
            Next
            ' Only the names are used to set the check state.
            chkKPIs.SetChecked(list.ToArray(GetType(String)))
        End Set
    End Property

    Private Sub KPIPropertiesControl_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        ' When the panel leaves its parent, the selection is pushed back to the control. Reading
        ' SelectedKPIs here may mark the panel as changed.
        If Me.Parent Is Nothing AndAlso ParentControl IsNot Nothing Then
            ParentControl.KPIs = SelectedKPIs
        End If
    End Sub
End Class
