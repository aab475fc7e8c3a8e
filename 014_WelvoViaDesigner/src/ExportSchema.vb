' Runs an export dialog that collects which custom tables, template files and layout files to
' include, along with several include flags, and hands them all to MetadataManager.Save. The Load
' handler fills the three checked lists from the metadata manager's custom tables and from the
' workgroup's Templates and Layouts folders. The OK override checks the file name, then gathers
' the checked items of each list only when that list's group checkbox is ticked. The group
' checkboxes show or hide their lists. The manager must be passed to the constructor, because Load
' reads it as soon as the form is shown.
Imports Act.UI
Imports Act.UI.LayoutDesigner

Public Class ExportSchema

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        _MetadataManager = MetadataManager
    End Sub

    Private _MetadataManager As MetaDataManager
    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Private Sub ExportSchema_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' This default is replaced near the end of Load by a name built from the current database,
        ' so it only remains if a later step throws.
        txtFileName.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\WelvoVia Designer Export.draravan.xml"
        ' A Checked assignment that changes the value raises the CheckedChanged handlers below,
        ' which keep each list's visibility in step. Templates therefore start out hidden.
        chkExportCustomEntities.Checked = True
        chkExportMainEntities.Checked = True
        chkExportLayouts.Checked = True
        chkExportACTScripts.Checked = True
        chkExportTemplates.Checked = False

        chkCustomEntities.DisplayMember = "DisplayName"

        Dim Item As Integer
        For Each ct As CustomTable In MetadataManager.CTM.CustomTables
            ' Add returns the index of the new item, and that index is used to check the item
            ' straight away, before Sorted reorders the list.
            Item = chkCustomEntities.Items.Add(ct)
            chkCustomEntities.SetItemChecked(Item, True)
        Next
        chkCustomEntities.Sorted = True

        chkTemplates.DisplayMember = "Name"
        ' Every .adtd file in the workgroup's Templates folder is listed and pre-checked.
        ' Directory.GetFiles throws if the folder does not exist.
        Dim Templates() As String = System.IO.Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Templates", "*.adtd")
        For Each File As String In Templates
            chkTemplates.Items.Add(New TemplateFile(File, System.IO.Path.GetFileName(File)), True)
        Next

        Dim Files() As String

        chkLayouts.DisplayMember = "Name"

        'treat cly separately to aly and gly
        Dim ActList As LayoutFileInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(LayoutType.List)
        ' The list layout is checked only when a file's full path equals fileName exactly. A path
        ' spelled differently, for example with different case or no folder, leaves every .cly
        ' file unchecked.
        Dim activeListLayout As String = ActList.fileName
        Files = System.IO.Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Layouts", "*.cly")
        For Each File As String In Files
            'Add (true/false), if it is active, than we check it by default...
            chkLayouts.Items.Add(New TemplateFile(File, System.IO.Path.GetFileName(File)), File = activeListLayout)
        Next

        'treat AddressBook separately to groupwindow
        Files = System.IO.Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Layouts", "*.aly")
        ' Address book (.aly) and group window (.gly) files are added to the same list, each
        ' compared against the current layout of its own type.
        Dim ActAddress As LayoutFileInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(LayoutType.AddressBook)
        Dim activeAddressLayout As String = ActAddress.fileName
        For Each File As String In Files
            chkLayouts.Items.Add(New TemplateFile(File, System.IO.Path.GetFileName(File)), File = activeAddressLayout)
        Next

        Files = System.IO.Directory.GetFiles(MetadataManager.ActFwk.SupplementalFileManager.Workgroup.Path & "\Layouts", "*.gly")
        Dim ActGroup As LayoutFileInfo = MetadataManager.ActUI.UILayoutDesignerManager.GetCurrentLayout(LayoutType.GroupWindow)
        Dim activeGroupLayout As String = ActGroup.fileName
        For Each File As String In Files
            chkLayouts.Items.Add(New TemplateFile(File, System.IO.Path.GetFileName(File)), File = activeGroupLayout)
        Next

        ' Builds the default file name on the desktop from the current database name.
        txtFileName.Text = Environment.GetFolderPath(Environment.SpecialFolder.Desktop) & "\" & MetadataManager.ActFwk.CurrentDatabase & " Export.draravan.xml"

    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        MyBase.btnOK_Click(sender, e)

        ' Only an empty name is rejected, so a name of spaces passes. Setting DialogResult to None
        ' after the base handler has run keeps the dialog open.
        If txtFileName.Text.Length = 0 Then
            MsgBox("You must enter a filename before you can save.", MsgBoxStyle.Information)
            Me.DialogResult = Windows.Forms.DialogResult.None
        Else
            Dim Description As String = txtDescription.Text
            Dim CustomEntities As New ArrayList
            ' When a group is unticked, its list is sent empty. The custom tables also get a
            ' separate flag, but the templates and layouts are signalled only by an empty list.
            If chkExportCustomEntities.Checked Then
                For Each c As CustomTable In chkCustomEntities.CheckedItems
                    ' Save receives the table Name, not the DisplayName shown in the list.
                    CustomEntities.Add(c.Name)
                Next
            End If
            Dim Templates As New ArrayList
            If chkExportTemplates.Checked Then
                For Each c As TemplateFile In chkTemplates.CheckedItems
                    Templates.Add(c.Path)
                Next
            End If
            Dim Layouts As New ArrayList
            If chkExportLayouts.Checked Then
                For Each c As TemplateFile In chkLayouts.CheckedItems
                    Layouts.Add(c.Path)
                Next
            End If
            MetadataManager.Save(txtFileName.Text, Description, _
                chkExportCustomEntities.Checked, _
                chkExportMainEntities.Checked, _
                chkExportACTScripts.Checked, _
                CustomEntities, Templates, Layouts)
        End If

    End Sub

    Private Sub btnBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowse.Click
        Dim dlg As New SaveFileDialog

        dlg.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        If String.IsNullOrEmpty(txtFileName.Text) Then
            dlg.FileName = dlg.InitialDirectory & "\WelvoVia Designer Export.draravan.xml"
        Else
            dlg.FileName = txtFileName.Text
        End If

        dlg.Filter = "(*.draravan.xml)|*.draravan.xml"

        ' Points the folder at the proposed file's directory, so the desktop path set above only
        ' remains when the text box was empty.
        dlg.InitialDirectory = IO.Path.GetDirectoryName(dlg.FileName)

        Select Case dlg.ShowDialog(Me)
            ' On OK or Yes the chosen path replaces the text. A cancelled dialog leaves the text
            ' unchanged.
            Case Windows.Forms.DialogResult.OK, Windows.Forms.DialogResult.Yes : txtFileName.Text = dlg.FileName
            Case Else
                ' Do nothing
        End Select
    End Sub

    Private Sub chkExportCustomEntities_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportCustomEntities.CheckedChanged
        ' Hiding the list keeps its check marks. OK simply ignores them while the group is
        ' unticked.
        chkCustomEntities.Visible = chkExportCustomEntities.Checked
    End Sub

    Private Sub chkExportTemplates_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportTemplates.CheckedChanged
        chkTemplates.Visible = chkExportTemplates.Checked
    End Sub

    Private Sub chkExportLayouts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkExportLayouts.CheckedChanged
        chkLayouts.Visible = chkExportLayouts.Checked
    End Sub

    ''' <summary>
    ''' Serves both the template and the layout lists. Name is a property because DisplayMember
    ''' binds to properties, while Path holds the full path passed to Save.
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

End Class
