' Stand-in for Infragistics.Win.UltraWinTabControl: a tab control whose pages are UltraTabPageControl
' panels. A strip of tab buttons picks the page (hidden in the Wizard style, where code moves on).
Imports System.ComponentModel

Namespace Infragistics.Win.UltraWinTabControl

    Public Enum UltraTabControlStyle
        [Default]
        Wizard
    End Enum

    Public Class SelectedTabChangedEventArgs
        Inherits EventArgs
        Public Sub New(ByVal previousSelectedTab As UltraTab, ByVal tab As UltraTab)
            Me.PreviousSelectedTab = previousSelectedTab
            Me.Tab = tab
        End Sub
        Public ReadOnly Property PreviousSelectedTab As UltraTab
        Public ReadOnly Property Tab As UltraTab
    End Class

    Public Class UltraTabControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly _strip As New ToolStrip With {.Dock = DockStyle.Top, .GripStyle = ToolStripGripStyle.Hidden}
        Private _selectedTab As UltraTab
        Private _style As UltraTabControlStyle

        Public Event SelectedTabChanged(ByVal sender As Object, ByVal e As SelectedTabChangedEventArgs)

        Public Sub New()
            Tabs = New UltraTabsCollection(Me)
            Controls.Add(_strip)
        End Sub

        Public ReadOnly Property Tabs As UltraTabsCollection
        Public ReadOnly Property TabPageMargins As New TabPageMargins

        Public Property Style As UltraTabControlStyle
            Get
                Return _style
            End Get
            Set(ByVal value As UltraTabControlStyle)
                _style = value
                _strip.Visible = value <> UltraTabControlStyle.Wizard
            End Set
        End Property

        ''' <summary>Shows the tab's page and hides the others.</summary>
        Public Property SelectedTab As UltraTab
            Get
                Return _selectedTab
            End Get
            Set(ByVal value As UltraTab)
                If value Is _selectedTab Then Return
                Dim previous = _selectedTab
                _selectedTab = value
                ShowSelected()
                ' Only SelectedTabChanged is raised here, and only after the change. Infragistics
                ' raises SelectedTabChanging first, and its handler can cancel the change.
                RaiseEvent SelectedTabChanged(Me, New SelectedTabChangedEventArgs(previous, value))
            End Set
        End Property

        ''' <summary>
        ''' ShowSelected docks and shows only the tab pages. The SharedControlsPage is never put on
        ''' the control here, although in Infragistics its controls appear on every tab.
        ''' </summary>
        Friend Sub ShowSelected()
            _strip.Items.Clear()
            For Each t In Tabs
                Dim tab = t
                _strip.Items.Add(New ToolStripButton(tab.Text, Nothing, Sub() SelectedTab = tab) With {.Checked = tab Is _selectedTab})
                If tab.TabPage Is Nothing Then Continue For
                tab.TabPage.Dock = DockStyle.Fill
                tab.TabPage.Visible = tab Is _selectedTab
                If tab Is _selectedTab Then tab.TabPage.BringToFront()
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _selectedTab Is Nothing AndAlso Tabs.Count > 0 Then _selectedTab = Tabs(0)
            ShowSelected()
        End Sub
    End Class

    Public Class TabPageMargins
        Public Property ForceSerialization As Boolean
    End Class

    Public Class UltraTabsCollection
        Inherits OwnedCollection(Of UltraTab)

        Private ReadOnly _control As UltraTabControl

        Friend Sub New(ByVal control As UltraTabControl)
            _control = control
        End Sub

        Friend Overrides Sub Attach(ByVal tab As UltraTab, ByVal index As Integer)
            tab.TabControl = _control
            _control.ShowSelected()
        End Sub

        Friend Overrides Sub Detach(ByVal tab As UltraTab, ByVal index As Integer)
            tab.TabControl = Nothing
            _control.ShowSelected()
        End Sub
    End Class

    Public Class UltraTab
        Private _tabPage As UltraTabPageControl

        ''' <summary>The designer's flag (whether the tab was made with its page) is not used.</summary>
        Public Sub New(Optional ByVal createTabPage As Boolean = False)
        End Sub

        Public Property Text As String

        Public Property TabControl As UltraTabControl
            Get
                Return _TabControl
            End Get
            Friend Set(ByVal value As UltraTabControl)
                _TabControl = value
            End Set
        End Property
        Private _TabControl As UltraTabControl

        Public ReadOnly Property Index As Integer
            Get
                Return If(TabControl Is Nothing, -1, TabControl.Tabs.IndexOf(Me))
            End Get
        End Property

        Public Property TabPage As UltraTabPageControl
            Get
                Return _tabPage
            End Get
            Set(ByVal value As UltraTabPageControl)
                _tabPage = value
                If value IsNot Nothing Then value.Tab = Me
            End Set
        End Property
    End Class

    Public Class UltraTabPageControl
        Inherits Panel

        Public Property Tab As UltraTab
            Get
                Return _Tab
            End Get
            Friend Set(ByVal value As UltraTab)
                _Tab = value
            End Set
        End Property
        Private _Tab As UltraTab
    End Class

End Namespace
