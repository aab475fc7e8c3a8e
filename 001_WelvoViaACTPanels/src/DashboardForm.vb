' Provides an Act view titled "WelvoVia Dash" whose only real work is choosing the command bar the
' host shows with it. The lifecycle callbacks (load, unload, initialize, activate, deactivate,
' refresh) are empty, so the view keeps no state between calls.
Imports WelvoVia
Imports System.ComponentModel

Public Class DashboardForm
    Implements Act.UI.IView

    Public Sub OnLoad(ByVal actApp As Act.UI.ActApplication) Implements Act.UI.IView.OnLoad

    End Sub

    Public Sub OnUnLoad() Implements Act.UI.IView.OnUnLoad

    End Sub

    Public Function GetCommandBarCollection() As Act.UI.Core.CommandBar() Implements Act.UI.IView.GetCommandBarCollection

        Dim containsToolBar As Boolean = False

        ' Every bar is checked, with no early exit, so the flag ends up True if any bar in the
        ' explorer's collection is named "Contact Detail Toolbar".
        For Each tempBar As Act.UI.Core.CommandBar In Globals.ACTUI.Explorer.CommandBarCollection
            If (tempBar.Name = "Contact Detail Toolbar") Then
                containsToolBar = True
            End If
        Next

        If (containsToolBar) Then
            ' An upper bound of 0 gives a one-element array, so exactly one command bar is
            ' returned.
            Dim einfo As Act.UI.Core.CommandBar() = New Act.UI.Core.CommandBar(0) {}
            einfo.SetValue(Globals.ACTUI.Explorer.CommandBarCollection("Contact Detail Toolbar"), 0)
            Return einfo
        Else
            ' When the contact detail toolbar is absent, the first bar in the explorer's
            ' collection is returned instead.
            Dim einfo As Act.UI.Core.CommandBar() = New Act.UI.Core.CommandBar(0) {}
            einfo.SetValue((Globals.ACTUI.Explorer.CommandBarCollection.Item(0)), 0)
            Return einfo
        End If

    End Function

    Public Sub Initialize(ByVal viewAgent As Act.UI.ViewAgent) Implements Act.UI.IView.Initialize

    End Sub

    Public Function InterfaceDisplayName() As String Implements Act.UI.IView.InterfaceDisplayName
        Return "WelvoVia Dash"
    End Function

    Public Sub OnViewActivate() Implements Act.UI.IView.OnViewActivate

    End Sub

    Public Sub OnViewDeactivate(ByVal ce As System.ComponentModel.CancelEventArgs) Implements Act.UI.IView.OnViewDeactivate

    End Sub

    Public Sub RefreshView() Implements Act.UI.IView.RefreshView

    End Sub
End Class
