' Hosts the entity designer dialog, a navigation tree on the left and one designer panel in
' pnlDesigners. On load it rejects remote subscriber databases and users who are neither
' administrator nor manager, then builds the tree from the metadata manager's custom tables and
' selects Home. Each tree selection disposes the current panel and creates a new one chosen by
' matching the node key, and each new panel's ActionOccured event is wired back to this form so
' the panel can rebuild or reselect tree nodes. A right-click menu deletes tables, OK saves the
' metadata, and a menu item exports table names to Excel.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design
Imports QWhale.Editor

Imports QWhale.Syntax
Imports QWhale.Syntax.Parsers.Sql
Imports QWhale.Editor.Design
Imports QWhale.Editor.Dialogs
Imports QWhale.Editor.Nodes
Imports QWhale.Editor.Items

Imports WelvoVia.Designer.Reports
Imports WelvoVia.Designer.Vba

Imports ACT.Common.Core

Imports Infragistics.Win.UltraWinTree
Imports Act.Framework.Designer

Partial Public Class EntityManager
    Inherits BaseDialog


    ''' <summary>
    ''' InitializeComponent must run before the manager is stored, and the manager must be supplied
    ''' before Load, because the load and tree handlers all read it through the MetadataManager
    ''' property.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        ' This call is required by the designer.
        InitializeComponent()
        Me._MetadataManager = MetadataManager

    End Sub

#Region "Form Properties"

    Private _MetadataManager As MetaDataManager
    Private ReadOnly Property MetadataManager As MetaDataManager
        Get
            Return Me._MetadataManager
        End Get
    End Property

    Private FilterFieldsUpdating As Boolean = False
    Dim _CurrentDesigner As BaseEntityManagerPanel
    Public Property CurrentDesigner As BaseEntityManagerPanel
        Get
            Return _CurrentDesigner
        End Get
        Set(ByVal value As BaseEntityManagerPanel)
            _CurrentDesigner = value
        End Set
    End Property

#End Region

#Region "Load Form"

    Private Sub TableManager_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        ' The subscriber check runs before the permission check, so a remote database is refused
        ' whatever the user's role; Exit Sub stops the tree from being built on a closing form.
        If MetadataManager.ActFwk.ActDatabase.IsSubscriber Then
            MsgBox("You cannot perform this action within a remote database.", MsgBoxStyle.Exclamation)
            Me.Close()
            Exit Sub
        End If

        If MetadataManager.IsUserAdministrator OrElse MetadataManager.IsUserManager Then

            CreateTree()
            ' Selecting Home raises AfterSelect, which loads the Home panel, so the dialog opens
            ' showing it.
            treeNav.Nodes("Home").Selected = True
        Else
            MsgBox("You do not have sufficient permission to use this window", MsgBoxStyle.Information)
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the whole tree from scratch each time, so any earlier selection and expansion is
    ''' lost. Top-level child keys equal their captions ("Tables", "Screens", "Calculations",
    ''' "Scripts"). A table shown as "Orders" gets the key "Orders\TableOptions" with the caption
    ''' "Orders", and its Tag holds the CustomTable that the delete menu reads.
    ''' </summary>
    Private Sub CreateTree()
        treeNav.Nodes.Clear()

        Dim node As UltraTreeNode
        Dim nodeHome As UltraTreeNode = treeNav.Nodes.Add("Home")
        nodeHome.LeftImages.Add(My.Resources.Home)

        Dim nodeTables As UltraTreeNode = nodeHome.Nodes.Add("Tables")
        nodeTables.LeftImages.Add(My.Resources.TableSelectAll)

        Dim nodeScreens As UltraTreeNode = nodeHome.Nodes.Add("Screens")
        nodeScreens.LeftImages.Add(My.Resources.TableSelectAll)

        For Each tbl As CustomTable In MetadataManager.CTM.CustomTables
            node = nodeTables.Nodes.Add(tbl.DisplayName & "\TableOptions", tbl.DisplayName)
            node.Tag = tbl
        Next

        node = nodeHome.Nodes.Add("Calculations")
        node.LeftImages.Add(My.Resources.Calculator)

        ' The Scripts node exists only when the scripting feature is present, so lookups of
        ' "Scripts" under Home can fail without it.
        If MetadataManager.ContainsFeature(Globals.Features.Scripting) Then
            node = nodeHome.Nodes.Add("Scripts")
            node.LeftImages.Add(My.Resources.Component)
        End If

        nodeHome.Expanded = True
        nodeTables.Expanded = True

    End Sub

    Private Sub EntityManager_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed

    End Sub

    ''' <summary>
    ''' RefreshEntities rebuilds the tree and then reselects the affected table by its display-name
    ''' key. Selecting a node raises AfterSelect, which disposes the panel that raised this event
    ''' and creates a new one.
    ''' </summary>
    Private Sub DesignerPanel_ActionOccured(ByVal sender As Object, ByVal e As BaseEntityManagerPanel.ActionOccuredEventArgs)
        Select Case e.Action
            Case BaseEntityManagerPanel.ActionOccuredEventArgs.Actions.RefreshEntities
                CreateTree()
                If e.CustomTable IsNot Nothing Then
                    If treeNav.Nodes("Home").Nodes("Tables").Nodes(e.CustomTable.DisplayName & "\TableOptions") IsNot Nothing Then
                        treeNav.Nodes("Home").Nodes("Tables").Nodes(e.CustomTable.DisplayName & "\TableOptions").Expanded = True
                        treeNav.Nodes("Home").Nodes("Tables").Nodes(e.CustomTable.DisplayName & "\TableOptions").Selected = True
                    End If

                End If
            ' Args(0) is first treated as a key under Home, for example "Calculations". If that
            ' lookup or selection throws, it is retried under Tables, for example
            ' "Orders\TableOptions". A second failure is ignored, leaving the selection unchanged.
            Case BaseEntityManagerPanel.ActionOccuredEventArgs.Actions.SelectEntity, BaseEntityManagerPanel.ActionOccuredEventArgs.Actions.GoToTable
                If e.Args.Length > 0 Then
                    Try
                        treeNav.Nodes("Home").Nodes(e.Args(0)).Selected = True
                    Catch
                        Try
                            treeNav.Nodes("Home").Nodes("Tables").Nodes(e.Args(0)).Selected = True
                        Catch ex As Exception
                        End Try
                    End Try
                End If
        End Select
    End Sub

#End Region


#Region "Navigation Tree"

    ''' <summary>
    ''' Only the first new selection is used. The old panel's handler is removed before it is
    ''' disposed, so the disposed panel no longer calls back into this form. Only Controls(0) is
    ''' handled because this method always clears the panel before adding exactly one control. The
    ''' cast assumes that control derives from BaseEntityManagerPanel.
    ''' </summary>
    Private Sub treeNav_AfterSelect(ByVal sender As Object, ByVal e As Infragistics.Win.UltraWinTree.SelectEventArgs) Handles treeNav.AfterSelect

        If e.NewSelections.Count > 0 Then
            Dim selNode As Infragistics.Win.UltraWinTree.UltraTreeNode = e.NewSelections(0)

            If pnlDesigners.Controls.Count > 0 Then
                RemoveHandler CType(Me.pnlDesigners.Controls(0), BaseEntityManagerPanel).ActionOccured, AddressOf DesignerPanel_ActionOccured
                Me.pnlDesigners.Controls(0).Dispose()
            End If

            Me.pnlDesigners.Controls.Clear()

            ' Keys are matched by substring in this order, and the first match wins. The order
            ' therefore decides which panel a key containing more than one of these words opens.
            If e.NewSelections(0).Key.Contains("Home") Then
                Dim designerPanel As New Home(Me.MetadataManager)
                designerPanel.Dock = DockStyle.Fill
                Me.pnlDesigners.Controls.Add(designerPanel)
                AddHandler designerPanel.ActionOccured, AddressOf DesignerPanel_ActionOccured


            ElseIf e.NewSelections(0).Key.Contains("Tables") Then
                Dim designerPanel As New Tables(Me.MetadataManager)
                ' CreateTree never sets Tag on the top-level nodes, so selecting the Tables,
                ' Screens or Calculations node passes Nothing here.
                designerPanel.CustomTable = selNode.Tag
                designerPanel.Dock = DockStyle.Fill
                Me.pnlDesigners.Controls.Add(designerPanel)
                AddHandler designerPanel.ActionOccured, AddressOf DesignerPanel_ActionOccured

            ElseIf e.NewSelections(0).Key.Contains("Screens") Then
                Dim designerPanel As New Screens(Me.MetadataManager)
                designerPanel.CustomTable = selNode.Tag
                designerPanel.Dock = DockStyle.Fill
                Me.pnlDesigners.Controls.Add(designerPanel)
                AddHandler designerPanel.ActionOccured, AddressOf DesignerPanel_ActionOccured


            ElseIf e.NewSelections(0).Key.Contains("Calculations") Then
                Dim designerPanel As New DesignCalculation(Me.MetadataManager)
                designerPanel.CustomTable = selNode.Tag
                designerPanel.Dock = DockStyle.Fill
                Me.pnlDesigners.Controls.Add(designerPanel)
                AddHandler designerPanel.ActionOccured, AddressOf DesignerPanel_ActionOccured
                ' The update runs after the panel is added and its handler is attached, so any
                ' ActionOccured it raises already reaches this form.
                designerPanel.UpdateCalculations()

            ElseIf e.NewSelections(0).Key.Contains("Scripts") Then
                Dim designerPanel As New ManageScripts(Me.MetadataManager)
                designerPanel.Dock = DockStyle.Fill
                Me.pnlDesigners.Controls.Add(designerPanel)
                AddHandler designerPanel.ActionOccured, AddressOf DesignerPanel_ActionOccured
                designerPanel.UpdateScripts()
            End If
        End If
    End Sub

    Protected Overrides Sub btnOK_Click(sender As Object, e As EventArgs)
        MyBase.btnOK_Click(sender, e)

        ' The metadata is saved only after the base OK handling has run, with "AutoSave" passed
        ' alongside the global metadata file path.
        Me.MetadataManager.Save(Globals.MetadataFile, "AutoSave")
    End Sub

    Private Sub btnAbout_Click(sender As Object, e As EventArgs) Handles btnAbout.Click
        Dim aboutBox As New AboutBox(MetadataManager)
        aboutBox.AppEntryAssembly = System.Reflection.Assembly.GetAssembly(GetType(EntityManager))
        aboutBox.AppTitle = "WelvoVia Designer - " & MetadataManager.Edition
        aboutBox.ShowDialog(Me)
    End Sub

#End Region

#Region "Navigation Tree Context Menu"

    ''' <summary>
    ''' Requires two Yes answers before deleting. The form is disabled and the updating flag is set
    ''' for the duration, and the Finally block restores both even if DeleteTable throws. The tree
    ''' is rebuilt only when the delete returns normally.
    ''' </summary>
    Private Sub mnuDeleteTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' The right-click handler selects the clicked node before showing this menu, so
        ' SelectedNodes(0) is the table node, whose Tag holds the CustomTable.
        Dim tbl As CustomTable = Me.treeNav.SelectedNodes(0).Tag
        If tbl IsNot Nothing Then
            If MsgBox("WARNING: Deleting this table (" & tbl.DisplayName & ") will also erase all data stored in this table and cannot be undone.  Are you sure that you want to delete this table?", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                If MsgBox("This action cannot be undone.  Are you sure you want to continue?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                    Globals.ShowUpdatingForm = True
                    Me.Enabled = False
                    Try
                        MetadataManager.CTM.DeleteTable(tbl.Name)
                        CreateTree()
                    Finally
                        Me.Enabled = True
                        Globals.ShowUpdatingForm = False
                    End Try
                End If
            End If
        End If
    End Sub

    Private Sub treeNav_MouseUp(sender As Object, e As MouseEventArgs) Handles treeNav.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' The node under the cursor is selected explicitly because a right-click does not do
            ' it here, and the menu actions read the selection.
            Dim node As UltraTreeNode = treeNav.GetNodeFromPoint(e.X, e.Y)
            If node Is Nothing Then Exit Sub

            ' "Orders\TableOptions" does not contain "Tables", so table nodes fall through to the
            ' next branch; the Tables node itself gets a menu with no items.
            If node.Key.Contains("Tables") Then
                treeNav.SelectedNodes.Clear()
                node.Selected = True
                Dim m As New ContextMenu()
                m.Show(treeNav, e.Location)


            ElseIf node.Key.Contains("TableOptions") Then

                treeNav.SelectedNodes.Clear()
                node.Selected = True
                Dim m As New ContextMenu()
                m.MenuItems.Add("&Delete Table", AddressOf mnuDeleteTable_Click)
                m.Show(treeNav, e.Location)



            ElseIf node.Key.Contains("Fields") Then
            ElseIf node.Key.Contains("Screens") Then
            ElseIf node.Key.Contains("Relationships") Then
            ElseIf node.Key.Contains("Calculations") Then
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Starts Excel through COM interop and adds a workbook with a single worksheet. It writes a
    ''' title in A1, then one display name per custom table down column A. With three tables the
    ''' names land in A2 to A4. The workbook is only made visible and is left unsaved for the user.
    ''' </summary>
    Private Sub mnuExportToExcel_Click(sender As System.Object, e As System.EventArgs) Handles mnuExportToExcel.Click
        Dim excel As New Microsoft.Office.Interop.Excel.Application

        Dim wb As Microsoft.Office.Interop.Excel.Workbook

        Dim ws As Microsoft.Office.Interop.Excel.Worksheet

        Dim rg As Microsoft.Office.Interop.Excel.Range

        wb = excel.Workbooks.Add(Microsoft.Office.Interop.Excel.XlWBATemplate.xlWBATWorksheet)

        With wb

            ws = .Worksheets(1)

        End With

        Dim lRow As Integer = 1
        Dim lCol As Integer = 1
        ws.Cells(lRow, lCol).value = "Custom Tables Export"
        lRow = lRow + 1
        ' lCol stays 1 throughout, so every name goes into column A.
        lCol = 1
        For Each ct As CustomTable In MetadataManager.CTM.CustomTables
            ws.Cells(lRow, lCol).value = ct.DisplayName
            lRow = lRow + 1
        Next
        excel.Visible = True

    End Sub

End Class
