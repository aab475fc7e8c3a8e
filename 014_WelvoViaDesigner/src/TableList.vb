' Shows the rows of one custom table in a grid view inside Act. Setting CustomTable points the
' grid at the table and refreshes it, and the grid's BeforeGridUpdate handler supplies the rows.
' The MetaDataManager from the constructor must be in place first, because the setter and the
' toolbar lookup both read it.
Imports System.ComponentModel
Imports WelvoVia.Designer.Shared
Imports Act.UI
Imports Act.UI.Core

Public Class TableList
	Implements IView

#Region " Variables "
	Private _CustomTable As CustomTable
	Private _MetadataManager As MetaDataManager

#End Region

#Region " Constructors "
	Public Sub New(ByVal MetadataManager As MetaDataManager)

		' This call is required by the Windows Form Designer.
		InitializeComponent()


		' Add any initialization after the InitializeComponent() call.
		_MetadataManager = MetadataManager
	End Sub

#End Region

#Region " Properties "
	Private ReadOnly Property MetadataManager() As MetaDataManager
		Get
			Return _MetadataManager
		End Get
	End Property

	Public Property CustomTable() As CustomTable
		Get
			Return _CustomTable
		End Get
		Set(ByVal Value As CustomTable)
			_CustomTable = Value

			' The grid is fully configured before UpdateGrid so the refresh uses the new table.
			grdList.MetadataManager = MetadataManager
			grdList.ShowAddButton = True
			grdList.ShowType = CSEDataGrid.ShowTypes.CustomTable
			grdList.CustomTable = Me.CustomTable
			grdList.UpdateGrid()

			' Value must not be Nothing, since its DisplayName becomes the window title.
			Me.Text = Me.CustomTable.DisplayName
		End Set
	End Property

#End Region

#Region " Event Handlers "
	Private Sub grdList_BeforeGridUpdate(ByVal sender As System.Object, ByVal e As BeforeGridUpdateEventArgs) Handles grdList.BeforeGridUpdate
		' Reloads the table's rows on each grid update, passing Nothing to GetRows.
		Dim newList = Me.CustomTable.GetRows(Nothing)
		grdList.CustomEntityList = newList
	End Sub
#End Region

#Region " Methods "

#Region " IView Implementation "

	''' <summary>
	''' The load, unload, initialize, activate and refresh hooks do no work here.
	''' </summary>
	Public Sub OnLoad(ByVal actApp As ActApplication) Implements IView.OnLoad
	End Sub

	Public Sub OnUnLoad() Implements IView.OnUnLoad
	End Sub

	Public Function GetCommandBarCollection() As CommandBar() Implements IView.GetCommandBarCollection

		' Looks for the toolbar by name. If there is none, the first bar in the collection is used
		' instead.
		Dim found As Boolean = False
		For Each command As CommandBar In Me.MetadataManager.ActUI.Explorer.CommandBarCollection
			If command.Name = "Contact Detail Toolbar" Then
				found = True
			End If
		Next
		If found Then
			Dim bars(0) As CommandBar
			bars(0) = Me.MetadataManager.ActUI.Explorer.CommandBarCollection("Contact Detail Toolbar")
			Return bars
		Else
			Dim bars(0) As CommandBar
			bars(0) = Me.MetadataManager.ActUI.Explorer.CommandBarCollection(0)
			Return bars
		End If

	End Function

	Public Sub Initialize(ByVal viewAgent As ViewAgent) Implements IView.Initialize
	End Sub

	Public Function InterfaceDisplayName() As String Implements IView.InterfaceDisplayName
		' Before any table is assigned, the display name is an empty string.
		If Not Me.CustomTable Is Nothing Then
			Return Me.CustomTable.DisplayName
		Else
			Return ""
		End If
	End Function

	Public Sub OnViewActivate() Implements IView.OnViewActivate
	End Sub

	Public Sub OnViewDeactivate(ByVal ce As System.ComponentModel.CancelEventArgs) Implements IView.OnViewDeactivate
	End Sub

	Public Sub RefreshView() Implements IView.RefreshView
	End Sub

#End Region

#End Region

End Class
