' Lets the user pick what to export (custom tables, template files, layout files and scripts) and
' a target file, then hands those choices to the metadata manager's Save. Load fills the checked
' list boxes from the manager and from files in the workgroup's Templates and Layouts folders. The
' OK handler reads the checked items back into array lists of names or paths, asks for
' confirmation if any selected item is locked, and calls Save. Each master checkbox shows or hides
' its list and decides whether that list is read at all.
Imports System.IO
Imports WelvoVia.Designer.Scripting
Imports Act.UI.LayoutDesigner

Public Class ExportSchema
    Inherits BaseDialog

    ''' <summary>
    ''' Set once in the constructor and read by every handler through the property; nothing checks
    ''' it for Nothing.
    ''' </summary>
    Private _MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.New()
        Me.InitializeComponent()
        _MetadataManager = MetadataManager
    End Sub

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Private Sub ExportSchema_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim uiLayout As LayoutFileInfo
        Dim sTemplate As String
        Dim sListFocusName As String
        Dim sGroupFocusName As String
        Dim sOpportunityFocusName As String

        ' Placeholder only; the end of this handler replaces it with a name built from the current
        ' database.
        txtFileName.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\WelvoVia Designer Export.draravan.xml"

        chkExportCustomEntities.Checked = True
        chkExportMainEntities.Checked = True
        chkExportLayouts.Checked = True
        chkExportACTScripts.Checked = True
        ' Templates start unchecked, so they are skipped on OK even though every template item
        ' below is added checked.
        chkExportTemplates.Checked = False

        '======================================
        'Add custom entities
        '======================================
        chkCustomEntities.DisplayMember = "DisplayName"
        ' Every custom table is listed and pre-checked, so by default all of them are exported.
        For Each lTable As CustomTable In MetadataManager.CTM.CustomTables
            Dim i As Integer = chkCustomEntities.Items.Add(lTable)
            chkCustomEntities.SetItemChecked(i, True)
        Next
        chkCustomEntities.Sorted = True
        '======================================

        '======================================
        'Add templates
        '======================================
        chkTemplates.DisplayMember = "Name"
        ' Directory.GetFiles throws if the workgroup's Templates folder does not exist. Each .adtd
        ' file is added checked and wrapped so that the list shows the bare file name but keeps
        ' the full path.
        Dim lTemplateFiles() As String = Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path + "\Templates", "*.adtd")
        For Each sFile In lTemplateFiles
            chkTemplates.Items.Add(New TemplateFile(sFile, Path.GetFileName(sFile)), True)
        Next

        chkGlobalScripts.DisplayMember = "Name"
        ' Only scripts whose trigger event is the ACT event are offered, and they are added
        ' unchecked.
        For Each lScript As Script In MetadataManager.ScriptManager.Scripts
            If lScript.TriggerEvent = ScriptManager.Events.ACT Then
                chkGlobalScripts.Items.Add(lScript)
            End If
        Next


        '======================================
        'Add layouts
        '======================================
        chkLayouts.DisplayMember = "Name"

        'Contact/Lead layouts
        uiLayout = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(LayoutType.ContactLead)
        sTemplate = uiLayout.fileName
        Dim lLayoutFiles() As String = Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path + "\Layouts", "*.cly")
        For Each sFile In lLayoutFiles
            ' An item is pre-checked only when its full path equals the current layout's file name
            ' as exact, case-sensitive text. For example, if the current layout is
            ' C:\WG\Layouts\Main.cly and GetFiles returns that same string, only Main.cly is
            ' checked.
            chkLayouts.Items.Add(New TemplateFile(sFile, Path.GetFileName(sFile)), (sFile = sTemplate))
        Next

        'Company layouts
        lLayoutFiles = Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path + "\Layouts", "*.aly")
        ' Same pattern for company layouts. The current file name is read before the loop that
        ' compares against it.
        uiLayout = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(LayoutType.Company)
        sListFocusName = uiLayout.fileName
        For Each sFile In lLayoutFiles
            chkLayouts.Items.Add(New TemplateFile(sFile, Path.GetFileName(sFile)), (sFile = sListFocusName))
        Next

        'Group layouts
        lLayoutFiles = Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path + "\Layouts", "*.gly")
        uiLayout = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(LayoutType.Group)
        sGroupFocusName = uiLayout.fileName
        For Each sFile In lLayoutFiles
            chkLayouts.Items.Add(New TemplateFile(sFile, Path.GetFileName(sFile)), (sFile = sGroupFocusName))
        Next

        'Opportunity
        lLayoutFiles = Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path + "\Layouts", "*.oly")
        uiLayout = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(LayoutType.Opportunity)
        sOpportunityFocusName = uiLayout.fileName
        For Each sFile In lLayoutFiles
            chkLayouts.Items.Add(New TemplateFile(sFile, Path.GetFileName(sFile)), (sFile = sOpportunityFocusName))
        Next
        '======================================

        txtFileName.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) + "\" + MetadataManager.ActFwk.CurrentDatabase + " Export.draravan.xml"

    End Sub

    ''' <summary>
    ''' Calls the base handler first. The code below can then set DialogResult to None so the dialog
    ''' stays open.
    ''' </summary>
    Protected Overrides Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MyBase.btnOK_Click(sender, e)

        If txtFileName.Text.Length = 0 Then
            MsgBox("You must enter a filename before you can save.", MsgBoxStyle.Information)
            ' Clearing DialogResult keeps the dialog open so the user can enter a name.
            DialogResult = Windows.Forms.DialogResult.None
        Else
            Dim lLockedItems As Boolean = False
            Dim sDescription As String = txtDescription.Text
            Dim alCustomEntities As New ArrayList

            ' Each list is read only when its master checkbox is checked; otherwise its array list
            ' is passed to Save empty.
            If chkExportCustomEntities.Checked = True Then
                For Each lTable As CustomTable In chkCustomEntities.CheckedItems
                    alCustomEntities.Add(lTable.Name)

                    ' Lock state is taken from the manager's table, looked up by name, not from
                    ' the list item.
                    Dim ct As CustomTable = MetadataManager.CTM.CustomTable(lTable.Name)
                    If ct.IsLocked = True Then lLockedItems = True
                Next
            End If

            'Templates
            Dim alTemplates As New ArrayList
            If Me.chkExportTemplates.Checked = True Then
                For Each lTemplate As TemplateFile In Me.chkTemplates.CheckedItems
                    alTemplates.Add(lTemplate.Path)
                Next
            End If

            'Layouts
            Dim alLayouts As New ArrayList
            If Me.chkExportLayouts.Checked = True Then
                For Each Layout As TemplateFile In Me.chkLayouts.CheckedItems
                    alLayouts.Add(Layout.Path)
                Next
            End If

            'Scripts
            Dim alScripts As New ArrayList
            If Me.chkExportACTScripts.Checked = True Then
                For Each lScript As Script In Me.chkGlobalScripts.CheckedItems
                    alScripts.Add(lScript.Name)

                    ' A single locked script or table is enough to trigger the confirmation below.
                    If lScript.IsLocked = True Then lLockedItems = True
                Next
            End If


            If lLockedItems = True Then
                If MsgBox("You have selected some items which are locked.  If you import these items into a database that has not purchased those items from the Solution Place, they will not work.  Do you want to continue?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "Question") = MsgBoxResult.No Then
                    ' Answering No returns without calling Save.
                    Exit Sub
                End If
            End If

            ' Save receives flags only for custom entities, main entities and scripts. Whether
            ' templates and layouts are exported is expressed only through their lists being empty
            ' or filled.
            MetadataManager.Save(txtFileName.Text, sDescription, chkExportCustomEntities.Checked, chkExportMainEntities.Checked, chkExportACTScripts.Checked, alCustomEntities, alTemplates, alLayouts, alScripts)
        End If

    End Sub

    ''' <summary>
    ''' Opens a save dialog seeded from the text box and copies the chosen path back only when the
    ''' user confirms.
    ''' </summary>
    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim saveDialog As New SaveFileDialog

        saveDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        If String.IsNullOrEmpty(txtFileName.Text) Then
            ' With no name typed, the dialog starts with the generic export name on the desktop.
            saveDialog.FileName = saveDialog.InitialDirectory + "\WelvoVia Designer Export.draravan.xml"
        Else
            saveDialog.FileName = txtFileName.Text
        End If

        saveDialog.Filter = "(*.draravan.xml)|*.draravan.xml"

        ' Overrides the desktop default so the dialog opens in the folder of whatever file name
        ' was seeded.
        saveDialog.InitialDirectory = Path.GetDirectoryName(saveDialog.FileName)

        Select Case saveDialog.ShowDialog(Me)
            ' Any other result, such as Cancel, leaves the text box unchanged.
            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes
                txtFileName.Text = saveDialog.FileName
        End Select
    End Sub

    ''' <summary>
    ''' List item used for both template and layout entries. DisplayMember "Name" shows the file
    ''' name, while Path carries the full path that OK passes to Save.
    ''' </summary>
    Private Class TemplateFile
        Public Path As String
        Public _Name As String

        Public Sub New(ByVal Path As String, ByVal Name As String)
            Me.Path = Path
            _Name = Name
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return _Name
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Hiding a list keeps its check states, but the OK handler ignores them while the master box
    ''' is unchecked.
    ''' </summary>
    Private Sub chkExportCustomEntities_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportCustomEntities.CheckedChanged
        chkCustomEntities.Visible = chkExportCustomEntities.Checked
    End Sub

    Private Sub chkExportTemplates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportTemplates.CheckedChanged
        chkTemplates.Visible = chkExportTemplates.Checked
    End Sub
    Private Sub chkExportLayouts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportLayouts.CheckedChanged
        chkLayouts.Visible = chkExportLayouts.Checked
    End Sub
    ''' <summary>
    ''' Controls script visibility in the same way as the other master checkboxes.
    ''' </summary>
    Private Sub chkExportACTScripts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportACTScripts.CheckedChanged
        chkGlobalScripts.Visible = chkExportACTScripts.Checked
    End Sub
End Class
