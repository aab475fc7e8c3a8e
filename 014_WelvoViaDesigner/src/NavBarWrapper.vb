' Adds a navigation group backed by LeftPanel to the Infragistics explorer bar on the active UI,
' and reports when the user selects that group. The explorer bar types are resolved by reflection
' in the constructor. Create starts a timer whose ticks retry AddNavBarItem until the bar can take
' the group. Clicks then pass through GroupClick, a 100 ms background pause and done, which raises
' Clicked with "Nav/" plus Text on the UI thread. Text, LeftPanel and Image must be set before the
' group is added.
Imports System.Reflection.Emit
Imports System.Reflection
Imports Infragistics.Win.UltraWinExplorerBar

Public Class NavBarWrapper


    Private _MetadataManager As MetadataManager
    Private tUltraExplorerBarContainerControl As Type
    Private tUltraExplorerBarGroup As Type
    Private tUltraExplorerBar As Type
    Private tGroupClickEventHandler As Type

    Public Event Clicked(ByVal CommandId As String)

    Private tmrTimer As New Timer
    Private ExplorerBarContainerControl As Object
    Private ExplorerBarGroup As Object

    Property Text As String
    Property LeftPanel As LeftNavControl
    Property Image As Image

    Public Sub New(ByVal MetadataManager As MetadataManager)
        Me._MetadataManager = MetadataManager

        tUltraExplorerBarContainerControl = Reflection.Assembly.Load("Infragistics2.Win.UltraWinExplorerBar.v8.2").GetType("Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl")
        tUltraExplorerBarGroup = Reflection.Assembly.Load("Infragistics2.Win.UltraWinExplorerBar.v8.2").GetType("Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarGroup")
        tUltraExplorerBar = Reflection.Assembly.Load("Infragistics2.Win.UltraWinExplorerBar.v8.2").GetType("Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar")

        tGroupClickEventHandler = Reflection.Assembly.Load("Infragistics2.Win.UltraWinExplorerBar.v8.2").GetType("Infragistics.Win.UltraWinExplorerBar.GroupClickEventHandler")

        ExplorerBarGroup = Activator.CreateInstance(tUltraExplorerBarGroup)
        ExplorerBarContainerControl = Activator.CreateInstance(tUltraExplorerBarContainerControl)


    End Sub

    ReadOnly Property MetadataManager As MetadataManager
        Get
            Return Me._MetadataManager
        End Get
    End Property

    Sub Create()
        ' Polling starts at 500 ms, and AddNavBarItem lengthens the interval after each miss.
        tmrTimer.Interval = 500
        tmrTimer.Enabled = True
        AddHandler tmrTimer.Tick, AddressOf tmrTimer_Tick

    End Sub

    Private Sub tmrTimer_Tick(sender As Object, e As EventArgs)
        AddNavBarItem()
    End Sub

    Private Sub AddNavBarItem()

        Try
            If MetadataManager.ActUI Is Nothing Then
                Return
            End If
            If LeftPanel Is Nothing Then
                Return
            End If
            ' Searches the active UI recursively for the bar by name; if there is no match,
            ' indexing with (0) throws, and the Catch below rethrows it.
            Dim ctrl As Control = CType(MetadataManager.ActUI, Control).Controls.Find("ultraExplorerBar1", True)(0)
            Dim groups = ctrl.GetType.GetProperty("Groups").GetValue(ctrl, Nothing)
            Dim cnt As Integer = groups.GetType.GetProperty("Count").GetValue(groups, Nothing)

            ' The group is added only if the bar already has groups and has no control named Text
            ' yet, so it is never added twice.
            If cnt > 0 AndAlso ctrl.Controls.Find(Text, True).Length = 0 Then
                LeftPanel.NavBar = Me
                LeftPanel.Dock = DockStyle.Fill
                ExplorerBarContainerControl.Name = Text
                ExplorerBarContainerControl.Controls.Add(LeftPanel)

                ' Text is used as both the key and the caption, and GroupClick and done compare
                ' the selected group's Key against it.
                ExplorerBarGroup = CObj(ctrl).Groups.Add(Text, Text)
                ExplorerBarGroup.Settings.AppearancesSmall.HeaderAppearance.Image = Image

                ExplorerBarGroup.Container = ExplorerBarContainerControl
                CType(ExplorerBarContainerControl, Control).Tag = ExplorerBarGroup
                ctrl.Controls.Add(ExplorerBarContainerControl)

                CObj(ctrl).GroupSettings.Style = 6
                AddHandler ctrl.Click, AddressOf GroupClick

                ' Once the group is added, the timer stops and the handler is detached, so later
                ' ticks cannot add it again.
                tmrTimer.Enabled = False
                RemoveHandler tmrTimer.Tick, AddressOf tmrTimer_Tick

            Else
                ' Each miss adds 100 ms, so starting from 500 ms the interval reaches 10,000 ms
                ' after 95 misses, and the next miss disables the timer.
                If tmrTimer.Interval < (10 * 1000) Then
                    tmrTimer.Interval += 100
                Else
                    tmrTimer.Enabled = False
                End If
            End If
        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub GroupClick(ByVal sender As Object, ByVal e As EventArgs)

        Dim ctrl As Control = CType(MetadataManager.ActUI, Control).Controls.Find("ultraExplorerBar1", True)(0)
        Dim selGroup = ctrl.GetType.GetProperty("SelectedGroup").GetValue(ctrl, Nothing)
        Dim key As String = selGroup.GetType.GetProperty("Key").GetValue(selGroup, Nothing)

        ' A click starts the delayed check only when another group is selected, so clicking the
        ' group that is already selected raises nothing.
        If key <> Text Then
            thr.BeginInvoke(AddressOf done, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' BeginInvoke on this delegate runs th on a thread pool thread and calls done as its callback
    ''' after the 100 ms sleep.
    ''' </summary>
    Dim thr As New t(AddressOf th)
    Private Sub th()
        System.Threading.Thread.Sleep(100)
    End Sub
    Private Sub done(ByVal i As IAsyncResult)
        thr.EndInvoke(i)

        Dim ctrl As Control = CType(MetadataManager.ActUI, Control).Controls.Find("ultraExplorerBar1", True)(0)
        Dim selGroup = ctrl.GetType.GetProperty("SelectedGroup").GetValue(ctrl, Nothing)
        Dim key As String = selGroup.GetType.GetProperty("Key").GetValue(selGroup, Nothing)

        If key = Text Then
            ' done runs off the UI thread, so the event is raised through the active UI's
            ' BeginInvoke, with the lambda cast to t so it can serve as the delegate.
            CType(MetadataManager.ActUI, Control).BeginInvoke(CType(Sub() RaiseEvent Clicked("Nav/" & Text), t))
        End If

    End Sub

    Private Delegate Sub t()
End Class
