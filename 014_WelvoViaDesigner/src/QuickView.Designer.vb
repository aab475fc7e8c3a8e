Imports Act.Shared.ComponentModel
Imports Act.Shared.Windows.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QuickView
    Inherits Act.Shared.Windows.Forms.BaseDialog

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance49 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand1 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("CustomTable", -1)
        Dim CustomTableNameColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Name")
        Dim CustomTableDisplayNameColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName", -1, Nothing, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, False)
        Dim CustomTableImageColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Image")
        Dim CustomTableEntityNameColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("EntityName")
        Dim CustomTableGridGroupsColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("GridGroups")
        Dim CustomTableGridColumnsColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("GridColumns")
        Dim CustomTableFilterFieldsColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FilterFields")
        Dim CustomTableFilterFieldsUpdatedColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FilterFieldsUpdated")
        Dim CustomTableGridFilterColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("GridFilter")
        Dim CustomTableShowInLookupMenuColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ShowInLookupMenu")
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim CustomTableShowListViewColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ShowListView")
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim CustomTableAllowedLinkToContactColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedLinkToContact")
        Dim CustomTableAllowedLinkToCompanyColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedLinkToCompany")
        Dim CustomTableAllowedLinkToGroupColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedLinkToGroup")
        Dim CustomTableAllowedLinkToOpportunityColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowedLinkToOpportunity")
        Dim CustomTableShowContactTabColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ShowContactTab")
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim CustomTableShowCompanyTabColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ShowCompanyTab")
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim CustomTableShowGroupTabColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ShowGroupTab")
        Dim Appearance24 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim CustomTableShowOpportunityTabColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ShowOpportunityTab")
        Dim CustomTableParentEntityColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentEntity")
        Dim CustomTableManagerColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Manager")
        Dim CustomTableScreensColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Screens")
        Dim CustomTableRelationshipsColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Relationships")
        Dim CustomTableATMColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ATM")
        Dim CustomTableEntityTypeColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("EntityType")
        Dim CustomTableACTRecordTypeColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTRecordType")
        Dim CustomTableFieldDescriptorsColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldDescriptors")
        Dim CustomTableACTFieldDescriptorsColumn As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldDescriptors")
        Dim UltraGridBand2 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("GridGroups", 0)
        Dim UltraGridColumn1 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn2 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn3 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Width")
        Dim UltraGridColumn4 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SortType")
        Dim UltraGridColumn5 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SummaryType")
        Dim UltraGridBand3 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("GridColumns", 0)
        Dim UltraGridColumn6 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn7 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn8 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Width")
        Dim UltraGridColumn9 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SortType")
        Dim UltraGridColumn10 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SummaryType")
        Dim UltraGridBand4 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("FilterFields", 0)
        Dim UltraGridColumn11 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentEntityName")
        Dim UltraGridColumn12 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Entity")
        Dim UltraGridColumn13 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("CustomTable", -1, Nothing, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, False)
        Dim UltraGridColumn14 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldDescriptor")
        Dim UltraGridColumn15 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn16 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Script")
        Dim UltraGridColumn17 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Relationship")
        Dim UltraGridColumn18 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LookupTableName")
        Dim UltraGridColumn19 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldAlias")
        Dim UltraGridColumn20 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCustomField")
        Dim UltraGridColumn21 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Name")
        Dim UltraGridColumn22 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn23 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FullDisplayName")
        Dim UltraGridColumn24 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldType")
        Dim UltraGridColumn25 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLookupField")
        Dim UltraGridColumn26 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsMemoField")
        Dim UltraGridColumn27 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBooleanField")
        Dim UltraGridColumn28 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsContactField")
        Dim UltraGridColumn29 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCompanyField")
        Dim UltraGridColumn30 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsGroupField")
        Dim UltraGridColumn31 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsOpportunityField")
        Dim UltraGridColumn32 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsActivityField")
        Dim UltraGridColumn33 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsRelatedEntityField")
        Dim UltraGridColumn34 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsIdField")
        Dim UltraGridColumn35 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DropdownAttribute")
        Dim UltraGridColumn36 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("HasDropdown")
        Dim UltraGridColumn37 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowBlank")
        Dim UltraGridColumn38 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsTracked")
        Dim UltraGridColumn39 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MaxLength")
        Dim UltraGridColumn40 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DefaultValue")
        Dim UltraGridColumn41 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("PrecisionLeft")
        Dim UltraGridColumn42 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("PrecisionRight")
        Dim UltraGridColumn43 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ComponentType")
        Dim UltraGridColumn44 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsReadOnly")
        Dim UltraGridColumn45 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("PropertyType")
        Dim UltraGridColumn46 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Converter")
        Dim UltraGridColumn47 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLocalizable")
        Dim UltraGridColumn48 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SerializationVisibility")
        Dim UltraGridColumn49 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SupportsChangeEvents")
        Dim UltraGridColumn50 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Attributes")
        Dim UltraGridColumn51 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Category")
        Dim UltraGridColumn52 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Description")
        Dim UltraGridColumn53 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBrowsable")
        Dim UltraGridColumn54 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DesignTimeOnly")
        Dim UltraGridBand5 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Screens", 0)
        Dim UltraGridColumn55 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MetadataManager")
        Dim UltraGridColumn56 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Name", -1, Nothing, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, False)
        Dim UltraGridColumn57 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("TableDisplayName")
        Dim UltraGridColumn58 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Table")
        Dim UltraGridColumn59 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("TableName")
        Dim UltraGridColumn60 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("TableBackColor")
        Dim UltraGridColumn61 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("HeaderBackColor")
        Dim UltraGridColumn62 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FooterBackColor")
        Dim UltraGridColumn63 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("NumRows")
        Dim UltraGridColumn64 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("NumCols")
        Dim UltraGridColumn65 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("TabOrder")
        Dim UltraGridColumn66 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Controls")
        Dim UltraGridColumn67 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("EntityForm")
        Dim UltraGridColumn68 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ScreenSize")
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand6 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Controls", 4)
        Dim UltraGridColumn69 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn70 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Relationship")
        Dim UltraGridColumn71 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LayoutPosition")
        Dim UltraGridColumn72 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LabelText")
        Dim UltraGridColumn73 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LabelFont")
        Dim UltraGridColumn74 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Picture")
        Dim UltraGridColumn75 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldControl")
        Dim UltraGridColumn76 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldControlWidth")
        Dim UltraGridColumn77 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldControlHeight")
        Dim UltraGridColumn78 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LabelTextColor")
        Dim UltraGridColumn79 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldBackColor")
        Dim UltraGridColumn80 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldTextColor")
        Dim UltraGridColumn81 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldBackgroundColor")
        Dim UltraGridColumn82 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Screen")
        Dim UltraGridColumn83 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsPicture")
        Dim UltraGridColumn84 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLabel")
        Dim UltraGridBand7 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("Relationships", 0)
        Dim UltraGridColumn85 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MetadataManager")
        Dim UltraGridColumn86 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ChildGridGroups")
        Dim UltraGridColumn87 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentGridGroups")
        Dim UltraGridColumn88 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ChildGridColumns")
        Dim UltraGridColumn89 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentGridColumns")
        Dim UltraGridColumn90 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ShowLayoutTab")
        Dim UltraGridColumn91 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("RelationshipName", -1, Nothing, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, False)
        Dim UltraGridColumn92 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("RelationshipNameClean")
        Dim UltraGridColumn93 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentTableName")
        Dim UltraGridColumn94 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentTable")
        Dim UltraGridColumn95 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ChildTableName")
        Dim UltraGridColumn96 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ChildTable")
        Dim UltraGridColumn97 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ChildTableField")
        Dim UltraGridColumn98 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ChildTableFieldName")
        Dim UltraGridColumn99 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("GridFilter")
        Dim UltraGridColumn100 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ScreenName")
        Dim UltraGridColumn101 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Screen")
        Dim UltraGridColumn102 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentTableDisplayField")
        Dim UltraGridColumn103 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayFieldName")
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraGridBand8 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("ChildGridGroups", 6)
        Dim UltraGridColumn104 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn105 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn106 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Width")
        Dim UltraGridColumn107 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SortType")
        Dim UltraGridColumn108 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SummaryType")
        Dim UltraGridBand9 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("ParentGridGroups", 6)
        Dim UltraGridColumn109 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn110 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn111 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Width")
        Dim UltraGridColumn112 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SortType")
        Dim UltraGridColumn113 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SummaryType")
        Dim UltraGridBand10 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("ChildGridColumns", 6)
        Dim UltraGridColumn114 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn115 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn116 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Width")
        Dim UltraGridColumn117 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SortType")
        Dim UltraGridColumn118 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SummaryType")
        Dim UltraGridBand11 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("ParentGridColumns", 6)
        Dim UltraGridColumn119 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName")
        Dim UltraGridColumn120 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn121 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Width")
        Dim UltraGridColumn122 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SortType")
        Dim UltraGridColumn123 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SummaryType")
        Dim UltraGridBand12 As Infragistics.Win.UltraWinGrid.UltraGridBand = New Infragistics.Win.UltraWinGrid.UltraGridBand("FieldDescriptors", 0)
        Dim UltraGridColumn124 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ParentEntityName")
        Dim UltraGridColumn125 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Entity")
        Dim UltraGridColumn126 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("CustomTable")
        Dim UltraGridColumn127 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldDescriptor")
        Dim UltraGridColumn128 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Field")
        Dim UltraGridColumn129 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Script")
        Dim UltraGridColumn130 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Relationship")
        Dim UltraGridColumn131 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("LookupTableName")
        Dim UltraGridColumn132 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FieldAlias")
        Dim UltraGridColumn133 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCustomField")
        Dim UltraGridColumn134 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Name")
        Dim UltraGridColumn135 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DisplayName", -1, Nothing, 0, Infragistics.Win.UltraWinGrid.SortIndicator.Ascending, False)
        Dim UltraGridColumn136 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("FullDisplayName")
        Dim UltraGridColumn137 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ACTFieldType")
        Dim UltraGridColumn138 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLookupField")
        Dim UltraGridColumn139 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsMemoField")
        Dim UltraGridColumn140 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBooleanField")
        Dim UltraGridColumn141 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsContactField")
        Dim UltraGridColumn142 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsCompanyField")
        Dim UltraGridColumn143 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsGroupField")
        Dim UltraGridColumn144 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsOpportunityField")
        Dim UltraGridColumn145 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsActivityField")
        Dim UltraGridColumn146 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsRelatedEntityField")
        Dim UltraGridColumn147 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsIdField")
        Dim UltraGridColumn148 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DropdownAttribute")
        Dim UltraGridColumn149 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("HasDropdown")
        Dim UltraGridColumn150 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("AllowBlank")
        Dim UltraGridColumn151 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsTracked")
        Dim UltraGridColumn152 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("MaxLength")
        Dim UltraGridColumn153 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DefaultValue")
        Dim UltraGridColumn154 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("PrecisionLeft")
        Dim UltraGridColumn155 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("PrecisionRight")
        Dim UltraGridColumn156 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("ComponentType")
        Dim UltraGridColumn157 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsReadOnly")
        Dim UltraGridColumn158 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("PropertyType")
        Dim UltraGridColumn159 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Converter")
        Dim UltraGridColumn160 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsLocalizable")
        Dim UltraGridColumn161 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SerializationVisibility")
        Dim UltraGridColumn162 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("SupportsChangeEvents")
        Dim UltraGridColumn163 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Attributes")
        Dim UltraGridColumn164 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Category")
        Dim UltraGridColumn165 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("Description")
        Dim UltraGridColumn166 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("IsBrowsable")
        Dim UltraGridColumn167 As Infragistics.Win.UltraWinGrid.UltraGridColumn = New Infragistics.Win.UltraWinGrid.UltraGridColumn("DesignTimeOnly")
        Dim Appearance51 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Me.grdData = New Infragistics.Win.UltraWinGrid.UltraGrid()
        Me.CustomTableBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CustomTableBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlFooter
        '
        Me.pnlFooter.Location = New System.Drawing.Point(0, 485)
        Me.pnlFooter.Size = New System.Drawing.Size(830, 25)
        '
        'grdData
        '
        Me.grdData.DataSource = Me.CustomTableBindingSource
        Appearance14.BackColor = System.Drawing.Color.Transparent
        Appearance14.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.grdData.DisplayLayout.Appearance = Appearance14
        CustomTableNameColumn.Header.VisiblePosition = 0
        CustomTableNameColumn.Hidden = True
        CustomTableDisplayNameColumn.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        CustomTableDisplayNameColumn.Header.VisiblePosition = 1
        CustomTableDisplayNameColumn.Width = 144
        CustomTableImageColumn.Header.VisiblePosition = 2
        CustomTableImageColumn.Width = 59
        CustomTableEntityNameColumn.Header.VisiblePosition = 3
        CustomTableEntityNameColumn.Hidden = True
        CustomTableGridGroupsColumn.Header.VisiblePosition = 21
        CustomTableGridColumnsColumn.Header.VisiblePosition = 22
        CustomTableFilterFieldsColumn.Header.VisiblePosition = 23
        CustomTableFilterFieldsUpdatedColumn.Header.VisiblePosition = 4
        CustomTableFilterFieldsUpdatedColumn.Hidden = True
        CustomTableGridFilterColumn.Header.VisiblePosition = 5
        CustomTableGridFilterColumn.Hidden = True
        Appearance20.TextHAlignAsString = "Center"
        CustomTableShowInLookupMenuColumn.Header.Appearance = Appearance20
        CustomTableShowInLookupMenuColumn.Header.Caption = "Lookup Menu"
        CustomTableShowInLookupMenuColumn.Header.VisiblePosition = 11
        CustomTableShowInLookupMenuColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        Appearance21.TextHAlignAsString = "Center"
        CustomTableShowListViewColumn.Header.Appearance = Appearance21
        CustomTableShowListViewColumn.Header.Caption = "List View"
        CustomTableShowListViewColumn.Header.VisiblePosition = 10
        CustomTableShowListViewColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        CustomTableAllowedLinkToContactColumn.Header.VisiblePosition = 13
        CustomTableAllowedLinkToContactColumn.Hidden = True
        CustomTableAllowedLinkToCompanyColumn.Header.VisiblePosition = 14
        CustomTableAllowedLinkToCompanyColumn.Hidden = True
        CustomTableAllowedLinkToGroupColumn.Header.VisiblePosition = 15
        CustomTableAllowedLinkToGroupColumn.Hidden = True
        CustomTableAllowedLinkToOpportunityColumn.Header.VisiblePosition = 16
        CustomTableAllowedLinkToOpportunityColumn.Hidden = True
        Appearance22.TextHAlignAsString = "Center"
        CustomTableShowContactTabColumn.Header.Appearance = Appearance22
        CustomTableShowContactTabColumn.Header.Caption = "Contact Tab"
        CustomTableShowContactTabColumn.Header.VisiblePosition = 6
        CustomTableShowContactTabColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        Appearance23.TextHAlignAsString = "Center"
        CustomTableShowCompanyTabColumn.Header.Appearance = Appearance23
        CustomTableShowCompanyTabColumn.Header.Caption = "Company Tab"
        CustomTableShowCompanyTabColumn.Header.VisiblePosition = 7
        CustomTableShowCompanyTabColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        CustomTableShowCompanyTabColumn.Width = 101
        Appearance24.TextHAlignAsString = "Center"
        CustomTableShowGroupTabColumn.Header.Appearance = Appearance24
        CustomTableShowGroupTabColumn.Header.Caption = "Group Tab"
        CustomTableShowGroupTabColumn.Header.VisiblePosition = 8
        CustomTableShowGroupTabColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        CustomTableShowGroupTabColumn.Width = 102
        CustomTableShowOpportunityTabColumn.Header.Caption = "Opportunity Tab"
        CustomTableShowOpportunityTabColumn.Header.VisiblePosition = 9
        CustomTableShowOpportunityTabColumn.SortIndicator = Infragistics.Win.UltraWinGrid.SortIndicator.Disabled
        CustomTableShowOpportunityTabColumn.Width = 104
        CustomTableParentEntityColumn.Header.VisiblePosition = 12
        CustomTableParentEntityColumn.Hidden = True
        CustomTableManagerColumn.Header.VisiblePosition = 17
        CustomTableManagerColumn.Hidden = True
        CustomTableScreensColumn.Header.VisiblePosition = 24
        CustomTableRelationshipsColumn.Header.VisiblePosition = 26
        CustomTableATMColumn.Header.VisiblePosition = 25
        CustomTableATMColumn.Hidden = True
        CustomTableEntityTypeColumn.Header.VisiblePosition = 18
        CustomTableEntityTypeColumn.Hidden = True
        CustomTableACTRecordTypeColumn.Header.VisiblePosition = 19
        CustomTableACTRecordTypeColumn.Hidden = True
        CustomTableFieldDescriptorsColumn.Header.VisiblePosition = 27
        CustomTableACTFieldDescriptorsColumn.Header.VisiblePosition = 20
        CustomTableACTFieldDescriptorsColumn.Hidden = True
        UltraGridBand1.Columns.AddRange(New Object() {CustomTableNameColumn, CustomTableDisplayNameColumn, CustomTableImageColumn, CustomTableEntityNameColumn, CustomTableGridGroupsColumn, CustomTableGridColumnsColumn, CustomTableFilterFieldsColumn, CustomTableFilterFieldsUpdatedColumn, CustomTableGridFilterColumn, CustomTableShowInLookupMenuColumn, CustomTableShowListViewColumn, CustomTableAllowedLinkToContactColumn, CustomTableAllowedLinkToCompanyColumn, CustomTableAllowedLinkToGroupColumn, CustomTableAllowedLinkToOpportunityColumn, CustomTableShowContactTabColumn, CustomTableShowCompanyTabColumn, CustomTableShowGroupTabColumn, CustomTableShowOpportunityTabColumn, CustomTableParentEntityColumn, CustomTableManagerColumn, CustomTableScreensColumn, CustomTableRelationshipsColumn, CustomTableATMColumn, CustomTableEntityTypeColumn, CustomTableACTRecordTypeColumn, CustomTableFieldDescriptorsColumn, CustomTableACTFieldDescriptorsColumn})
        UltraGridBand1.Header.Caption = "Table"
        UltraGridColumn1.Header.VisiblePosition = 0
        UltraGridColumn2.Header.VisiblePosition = 1
        UltraGridColumn3.Header.VisiblePosition = 2
        UltraGridColumn4.Header.VisiblePosition = 3
        UltraGridColumn5.Header.VisiblePosition = 4
        UltraGridBand2.Columns.AddRange(New Object() {UltraGridColumn1, UltraGridColumn2, UltraGridColumn3, UltraGridColumn4, UltraGridColumn5})
        UltraGridBand2.Hidden = True
        UltraGridColumn6.Header.VisiblePosition = 0
        UltraGridColumn7.Header.VisiblePosition = 1
        UltraGridColumn8.Header.VisiblePosition = 2
        UltraGridColumn9.Header.VisiblePosition = 3
        UltraGridColumn10.Header.VisiblePosition = 4
        UltraGridBand3.Columns.AddRange(New Object() {UltraGridColumn6, UltraGridColumn7, UltraGridColumn8, UltraGridColumn9, UltraGridColumn10})
        UltraGridBand3.Hidden = True
        UltraGridColumn11.Header.VisiblePosition = 0
        UltraGridColumn12.Header.VisiblePosition = 1
        UltraGridColumn13.Header.VisiblePosition = 2
        UltraGridColumn14.Header.VisiblePosition = 3
        UltraGridColumn15.Header.VisiblePosition = 4
        UltraGridColumn16.Header.VisiblePosition = 5
        UltraGridColumn17.Header.VisiblePosition = 6
        UltraGridColumn18.Header.VisiblePosition = 7
        UltraGridColumn19.Header.VisiblePosition = 8
        UltraGridColumn20.Header.VisiblePosition = 9
        UltraGridColumn21.Header.VisiblePosition = 10
        UltraGridColumn22.Header.VisiblePosition = 11
        UltraGridColumn23.Header.VisiblePosition = 12
        UltraGridColumn24.Header.VisiblePosition = 13
        UltraGridColumn25.Header.VisiblePosition = 14
        UltraGridColumn26.Header.VisiblePosition = 15
        UltraGridColumn27.Header.VisiblePosition = 16
        UltraGridColumn28.Header.VisiblePosition = 17
        UltraGridColumn29.Header.VisiblePosition = 18
        UltraGridColumn30.Header.VisiblePosition = 19
        UltraGridColumn31.Header.VisiblePosition = 20
        UltraGridColumn32.Header.VisiblePosition = 21
        UltraGridColumn33.Header.VisiblePosition = 23
        UltraGridColumn34.Header.VisiblePosition = 24
        UltraGridColumn35.Header.VisiblePosition = 22
        UltraGridColumn36.Header.VisiblePosition = 25
        UltraGridColumn37.Header.VisiblePosition = 26
        UltraGridColumn38.Header.VisiblePosition = 27
        UltraGridColumn39.Header.VisiblePosition = 28
        UltraGridColumn40.Header.VisiblePosition = 29
        UltraGridColumn41.Header.VisiblePosition = 30
        UltraGridColumn42.Header.VisiblePosition = 31
        UltraGridColumn43.Header.VisiblePosition = 32
        UltraGridColumn44.Header.VisiblePosition = 33
        UltraGridColumn45.Header.VisiblePosition = 34
        UltraGridColumn46.Header.VisiblePosition = 35
        UltraGridColumn47.Header.VisiblePosition = 36
        UltraGridColumn48.Header.VisiblePosition = 37
        UltraGridColumn49.Header.VisiblePosition = 38
        UltraGridColumn50.Header.VisiblePosition = 39
        UltraGridColumn51.Header.VisiblePosition = 40
        UltraGridColumn52.Header.VisiblePosition = 41
        UltraGridColumn53.Header.VisiblePosition = 42
        UltraGridColumn54.Header.VisiblePosition = 43
        UltraGridBand4.Columns.AddRange(New Object() {UltraGridColumn11, UltraGridColumn12, UltraGridColumn13, UltraGridColumn14, UltraGridColumn15, UltraGridColumn16, UltraGridColumn17, UltraGridColumn18, UltraGridColumn19, UltraGridColumn20, UltraGridColumn21, UltraGridColumn22, UltraGridColumn23, UltraGridColumn24, UltraGridColumn25, UltraGridColumn26, UltraGridColumn27, UltraGridColumn28, UltraGridColumn29, UltraGridColumn30, UltraGridColumn31, UltraGridColumn32, UltraGridColumn33, UltraGridColumn34, UltraGridColumn35, UltraGridColumn36, UltraGridColumn37, UltraGridColumn38, UltraGridColumn39, UltraGridColumn40, UltraGridColumn41, UltraGridColumn42, UltraGridColumn43, UltraGridColumn44, UltraGridColumn45, UltraGridColumn46, UltraGridColumn47, UltraGridColumn48, UltraGridColumn49, UltraGridColumn50, UltraGridColumn51, UltraGridColumn52, UltraGridColumn53, UltraGridColumn54})
        UltraGridBand4.Hidden = True
        UltraGridColumn55.Header.VisiblePosition = 0
        UltraGridColumn55.Width = 125
        UltraGridColumn56.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn56.Header.Caption = "Screen Name"
        UltraGridColumn56.Header.VisiblePosition = 1
        UltraGridColumn56.Width = 59
        UltraGridColumn57.Header.Caption = "Table Name"
        UltraGridColumn57.Header.VisiblePosition = 2
        UltraGridColumn57.Hidden = True
        UltraGridColumn58.Header.VisiblePosition = 3
        UltraGridColumn58.Hidden = True
        UltraGridColumn59.Header.VisiblePosition = 4
        UltraGridColumn59.Hidden = True
        UltraGridColumn60.Header.Caption = "Color"
        UltraGridColumn60.Header.VisiblePosition = 5
        UltraGridColumn61.Header.VisiblePosition = 6
        UltraGridColumn61.Hidden = True
        UltraGridColumn62.Header.VisiblePosition = 7
        UltraGridColumn62.Hidden = True
        UltraGridColumn63.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn63.Header.Caption = "Rows"
        UltraGridColumn63.Header.VisiblePosition = 8
        UltraGridColumn63.Width = 101
        UltraGridColumn64.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn64.Header.Caption = "Columns"
        UltraGridColumn64.Header.VisiblePosition = 9
        UltraGridColumn64.Width = 102
        UltraGridColumn65.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn65.Header.Caption = "Tab Order"
        UltraGridColumn65.Header.VisiblePosition = 10
        UltraGridColumn65.Width = 104
        UltraGridColumn66.Header.VisiblePosition = 11
        UltraGridColumn67.Header.VisiblePosition = 12
        UltraGridColumn67.Hidden = True
        UltraGridColumn68.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn68.Header.Caption = "Screen Size"
        UltraGridColumn68.Header.VisiblePosition = 13
        UltraGridBand5.Columns.AddRange(New Object() {UltraGridColumn55, UltraGridColumn56, UltraGridColumn57, UltraGridColumn58, UltraGridColumn59, UltraGridColumn60, UltraGridColumn61, UltraGridColumn62, UltraGridColumn63, UltraGridColumn64, UltraGridColumn65, UltraGridColumn66, UltraGridColumn67, UltraGridColumn68})
        Appearance25.BackColor2 = System.Drawing.SystemColors.GradientActiveCaption
        UltraGridBand5.Header.Appearance = Appearance25
        UltraGridBand5.HeaderVisible = True
        UltraGridColumn69.Header.VisiblePosition = 0
        UltraGridColumn70.Header.VisiblePosition = 1
        UltraGridColumn71.Header.VisiblePosition = 2
        UltraGridColumn72.Header.VisiblePosition = 3
        UltraGridColumn73.Header.VisiblePosition = 4
        UltraGridColumn74.Header.VisiblePosition = 5
        UltraGridColumn75.Header.VisiblePosition = 6
        UltraGridColumn76.Header.VisiblePosition = 7
        UltraGridColumn77.Header.VisiblePosition = 8
        UltraGridColumn78.Header.VisiblePosition = 9
        UltraGridColumn79.Header.VisiblePosition = 10
        UltraGridColumn80.Header.VisiblePosition = 11
        UltraGridColumn81.Header.VisiblePosition = 12
        UltraGridColumn82.Header.VisiblePosition = 13
        UltraGridColumn83.Header.VisiblePosition = 14
        UltraGridColumn84.Header.VisiblePosition = 15
        UltraGridBand6.Columns.AddRange(New Object() {UltraGridColumn69, UltraGridColumn70, UltraGridColumn71, UltraGridColumn72, UltraGridColumn73, UltraGridColumn74, UltraGridColumn75, UltraGridColumn76, UltraGridColumn77, UltraGridColumn78, UltraGridColumn79, UltraGridColumn80, UltraGridColumn81, UltraGridColumn82, UltraGridColumn83, UltraGridColumn84})
        UltraGridBand6.Hidden = True
        UltraGridColumn85.Header.VisiblePosition = 0
        UltraGridColumn85.Width = 125
        UltraGridColumn86.Header.VisiblePosition = 1
        UltraGridColumn87.Header.VisiblePosition = 2
        UltraGridColumn88.Header.VisiblePosition = 3
        UltraGridColumn89.Header.VisiblePosition = 4
        UltraGridColumn90.Header.VisiblePosition = 6
        UltraGridColumn91.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn91.Header.Caption = "Name"
        UltraGridColumn91.Header.VisiblePosition = 5
        UltraGridColumn91.Width = 59
        UltraGridColumn92.Header.VisiblePosition = 9
        UltraGridColumn92.Width = 101
        UltraGridColumn93.Header.VisiblePosition = 7
        UltraGridColumn93.Hidden = True
        UltraGridColumn94.Header.VisiblePosition = 8
        UltraGridColumn94.Hidden = True
        UltraGridColumn95.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn95.Header.Caption = "Child Table"
        UltraGridColumn95.Header.VisiblePosition = 10
        UltraGridColumn96.Header.VisiblePosition = 11
        UltraGridColumn96.Hidden = True
        UltraGridColumn97.Header.VisiblePosition = 12
        UltraGridColumn97.Hidden = True
        UltraGridColumn98.Header.VisiblePosition = 14
        UltraGridColumn98.Width = 104
        UltraGridColumn99.Header.VisiblePosition = 13
        UltraGridColumn99.Hidden = True
        UltraGridColumn100.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn100.Header.Caption = "Screen"
        UltraGridColumn100.Header.VisiblePosition = 15
        UltraGridColumn100.Width = 102
        UltraGridColumn101.Header.VisiblePosition = 16
        UltraGridColumn101.Hidden = True
        UltraGridColumn102.Header.VisiblePosition = 17
        UltraGridColumn102.Hidden = True
        UltraGridColumn103.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        UltraGridColumn103.Header.Caption = "Display Field"
        UltraGridColumn103.Header.VisiblePosition = 18
        UltraGridBand7.Columns.AddRange(New Object() {UltraGridColumn85, UltraGridColumn86, UltraGridColumn87, UltraGridColumn88, UltraGridColumn89, UltraGridColumn90, UltraGridColumn91, UltraGridColumn92, UltraGridColumn93, UltraGridColumn94, UltraGridColumn95, UltraGridColumn96, UltraGridColumn97, UltraGridColumn98, UltraGridColumn99, UltraGridColumn100, UltraGridColumn101, UltraGridColumn102, UltraGridColumn103})
        Appearance16.BackColor2 = System.Drawing.SystemColors.GradientActiveCaption
        UltraGridBand7.Header.Appearance = Appearance16
        UltraGridBand7.HeaderVisible = True
        UltraGridColumn104.Header.VisiblePosition = 0
        UltraGridColumn105.Header.VisiblePosition = 1
        UltraGridColumn106.Header.VisiblePosition = 2
        UltraGridColumn107.Header.VisiblePosition = 3
        UltraGridColumn108.Header.VisiblePosition = 4
        UltraGridBand8.Columns.AddRange(New Object() {UltraGridColumn104, UltraGridColumn105, UltraGridColumn106, UltraGridColumn107, UltraGridColumn108})
        UltraGridBand8.Hidden = True
        UltraGridColumn109.Header.VisiblePosition = 0
        UltraGridColumn110.Header.VisiblePosition = 1
        UltraGridColumn111.Header.VisiblePosition = 2
        UltraGridColumn112.Header.VisiblePosition = 3
        UltraGridColumn113.Header.VisiblePosition = 4
        UltraGridBand9.Columns.AddRange(New Object() {UltraGridColumn109, UltraGridColumn110, UltraGridColumn111, UltraGridColumn112, UltraGridColumn113})
        UltraGridBand9.Hidden = True
        UltraGridColumn114.Header.VisiblePosition = 0
        UltraGridColumn115.Header.VisiblePosition = 1
        UltraGridColumn116.Header.VisiblePosition = 2
        UltraGridColumn117.Header.VisiblePosition = 3
        UltraGridColumn118.Header.VisiblePosition = 4
        UltraGridBand10.Columns.AddRange(New Object() {UltraGridColumn114, UltraGridColumn115, UltraGridColumn116, UltraGridColumn117, UltraGridColumn118})
        UltraGridBand10.Hidden = True
        UltraGridColumn119.Header.VisiblePosition = 0
        UltraGridColumn120.Header.VisiblePosition = 1
        UltraGridColumn121.Header.VisiblePosition = 2
        UltraGridColumn122.Header.VisiblePosition = 3
        UltraGridColumn123.Header.VisiblePosition = 4
        UltraGridBand11.Columns.AddRange(New Object() {UltraGridColumn119, UltraGridColumn120, UltraGridColumn121, UltraGridColumn122, UltraGridColumn123})
        UltraGridBand11.Hidden = True
        UltraGridColumn124.Header.VisiblePosition = 0
        UltraGridColumn124.Width = 125
        UltraGridColumn125.Header.VisiblePosition = 1
        UltraGridColumn125.Hidden = True
        UltraGridColumn126.Header.VisiblePosition = 2
        UltraGridColumn126.Hidden = True
        UltraGridColumn127.Header.VisiblePosition = 3
        UltraGridColumn127.Hidden = True
        UltraGridColumn128.Header.VisiblePosition = 4
        UltraGridColumn128.Hidden = True
        UltraGridColumn129.Header.VisiblePosition = 5
        UltraGridColumn129.Hidden = True
        UltraGridColumn130.Header.VisiblePosition = 6
        UltraGridColumn130.Hidden = True
        UltraGridColumn131.Header.VisiblePosition = 7
        UltraGridColumn131.Hidden = True
        UltraGridColumn132.Header.Caption = "Alias"
        UltraGridColumn132.Header.VisiblePosition = 11
        UltraGridColumn133.Header.VisiblePosition = 8
        UltraGridColumn133.Hidden = True
        UltraGridColumn134.Header.VisiblePosition = 9
        UltraGridColumn134.Hidden = True
        UltraGridColumn135.Header.Caption = "Name"
        UltraGridColumn135.Header.VisiblePosition = 10
        UltraGridColumn135.Width = 59
        UltraGridColumn136.Header.VisiblePosition = 12
        UltraGridColumn136.Width = 101
        UltraGridColumn137.Header.VisiblePosition = 13
        UltraGridColumn138.Header.VisiblePosition = 14
        UltraGridColumn138.Hidden = True
        UltraGridColumn139.Header.VisiblePosition = 15
        UltraGridColumn139.Hidden = True
        UltraGridColumn140.Header.VisiblePosition = 16
        UltraGridColumn140.Hidden = True
        UltraGridColumn141.Header.VisiblePosition = 17
        UltraGridColumn141.Hidden = True
        UltraGridColumn142.Header.VisiblePosition = 18
        UltraGridColumn142.Hidden = True
        UltraGridColumn143.Header.VisiblePosition = 19
        UltraGridColumn143.Hidden = True
        UltraGridColumn144.Header.VisiblePosition = 20
        UltraGridColumn144.Hidden = True
        UltraGridColumn144.Width = 98
        UltraGridColumn145.Header.VisiblePosition = 21
        UltraGridColumn145.Hidden = True
        UltraGridColumn146.Header.VisiblePosition = 23
        UltraGridColumn146.Hidden = True
        UltraGridColumn147.Header.VisiblePosition = 24
        UltraGridColumn147.Width = 104
        UltraGridColumn148.Header.VisiblePosition = 22
        UltraGridColumn148.Hidden = True
        UltraGridColumn149.Header.VisiblePosition = 25
        UltraGridColumn149.Hidden = True
        UltraGridColumn150.Header.VisiblePosition = 26
        UltraGridColumn150.Hidden = True
        UltraGridColumn151.Header.VisiblePosition = 27
        UltraGridColumn151.Hidden = True
        UltraGridColumn152.Header.VisiblePosition = 28
        UltraGridColumn152.Hidden = True
        UltraGridColumn153.Header.VisiblePosition = 29
        UltraGridColumn153.Hidden = True
        UltraGridColumn154.Header.VisiblePosition = 30
        UltraGridColumn154.Hidden = True
        UltraGridColumn155.Header.VisiblePosition = 31
        UltraGridColumn155.Hidden = True
        UltraGridColumn156.Header.VisiblePosition = 32
        UltraGridColumn156.Hidden = True
        UltraGridColumn157.Header.VisiblePosition = 33
        UltraGridColumn157.Hidden = True
        UltraGridColumn158.Header.VisiblePosition = 34
        UltraGridColumn158.Hidden = True
        UltraGridColumn159.Header.VisiblePosition = 35
        UltraGridColumn159.Hidden = True
        UltraGridColumn160.Header.VisiblePosition = 36
        UltraGridColumn160.Hidden = True
        UltraGridColumn161.Header.VisiblePosition = 37
        UltraGridColumn161.Hidden = True
        UltraGridColumn162.Header.VisiblePosition = 38
        UltraGridColumn162.Hidden = True
        UltraGridColumn163.Header.VisiblePosition = 39
        UltraGridColumn163.Hidden = True
        UltraGridColumn164.Header.VisiblePosition = 40
        UltraGridColumn164.Hidden = True
        UltraGridColumn165.Header.VisiblePosition = 41
        UltraGridColumn165.Hidden = True
        UltraGridColumn166.Header.VisiblePosition = 42
        UltraGridColumn166.Hidden = True
        UltraGridColumn167.Header.VisiblePosition = 43
        UltraGridColumn167.Hidden = True
        UltraGridBand12.Columns.AddRange(New Object() {UltraGridColumn124, UltraGridColumn125, UltraGridColumn126, UltraGridColumn127, UltraGridColumn128, UltraGridColumn129, UltraGridColumn130, UltraGridColumn131, UltraGridColumn132, UltraGridColumn133, UltraGridColumn134, UltraGridColumn135, UltraGridColumn136, UltraGridColumn137, UltraGridColumn138, UltraGridColumn139, UltraGridColumn140, UltraGridColumn141, UltraGridColumn142, UltraGridColumn143, UltraGridColumn144, UltraGridColumn145, UltraGridColumn146, UltraGridColumn147, UltraGridColumn148, UltraGridColumn149, UltraGridColumn150, UltraGridColumn151, UltraGridColumn152, UltraGridColumn153, UltraGridColumn154, UltraGridColumn155, UltraGridColumn156, UltraGridColumn157, UltraGridColumn158, UltraGridColumn159, UltraGridColumn160, UltraGridColumn161, UltraGridColumn162, UltraGridColumn163, UltraGridColumn164, UltraGridColumn165, UltraGridColumn166, UltraGridColumn167})
        Appearance51.BackColor2 = System.Drawing.SystemColors.GradientActiveCaption
        UltraGridBand12.Header.Appearance = Appearance51
        UltraGridBand12.Header.Caption = "Fields"
        UltraGridBand12.HeaderVisible = True
        UltraGridBand12.Override.AllowRowFiltering = Infragistics.Win.DefaultableBoolean.[True]
        UltraGridBand12.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand1)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand2)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand3)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand4)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand5)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand6)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand7)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand8)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand9)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand10)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand11)
        Me.grdData.DisplayLayout.BandsSerializer.Add(UltraGridBand12)
        Me.grdData.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.grdData.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance2.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.grdData.DisplayLayout.GroupByBox.Appearance = Appearance2
        Appearance17.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdData.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance17
        Me.grdData.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance3.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance3.BackColor2 = System.Drawing.SystemColors.Control
        Appearance3.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance3.ForeColor = System.Drawing.SystemColors.GrayText
        Me.grdData.DisplayLayout.GroupByBox.PromptAppearance = Appearance3
        Me.grdData.DisplayLayout.MaxColScrollRegions = 1
        Me.grdData.DisplayLayout.MaxRowScrollRegions = 1
        Appearance6.BackColor = System.Drawing.SystemColors.Window
        Appearance6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.grdData.DisplayLayout.Override.ActiveCellAppearance = Appearance6
        Appearance5.BackColor = System.Drawing.SystemColors.Highlight
        Appearance5.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.grdData.DisplayLayout.Override.ActiveRowAppearance = Appearance5
        Me.grdData.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.grdData.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance4.BackColor = System.Drawing.SystemColors.Window
        Me.grdData.DisplayLayout.Override.CardAreaAppearance = Appearance4
        Appearance7.BorderColor = System.Drawing.Color.Silver
        Appearance7.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.grdData.DisplayLayout.Override.CellAppearance = Appearance7
        Me.grdData.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.CellSelect
        Me.grdData.DisplayLayout.Override.CellPadding = 0
        Appearance18.BackColor = System.Drawing.SystemColors.Control
        Appearance18.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance18.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance18.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance18.BorderColor = System.Drawing.SystemColors.Window
        Me.grdData.DisplayLayout.Override.GroupByRowAppearance = Appearance18
        Appearance19.TextHAlignAsString = "Left"
        Me.grdData.DisplayLayout.Override.HeaderAppearance = Appearance19
        Me.grdData.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Appearance11.BackColor = System.Drawing.Color.Transparent
        Appearance11.BorderColor = System.Drawing.Color.Silver
        Me.grdData.DisplayLayout.Override.RowAppearance = Appearance11
        Me.grdData.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Me.grdData.DisplayLayout.Override.SelectTypeCell = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdData.DisplayLayout.Override.SelectTypeCol = Infragistics.Win.UltraWinGrid.SelectType.None
        Me.grdData.DisplayLayout.Override.SelectTypeRow = Infragistics.Win.UltraWinGrid.SelectType.[Single]
        Appearance26.BackColor = System.Drawing.SystemColors.ControlLight
        Me.grdData.DisplayLayout.Override.TemplateAddRowAppearance = Appearance26
        Me.grdData.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.grdData.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdData.Location = New System.Drawing.Point(0, 36)
        Me.grdData.Name = "grdData"
        Me.grdData.Size = New System.Drawing.Size(830, 449)
        Me.grdData.TabIndex = 3
        Me.grdData.Text = "UltraGrid1"
        '
        'CustomTableBindingSource
        '
        Me.CustomTableBindingSource.DataSource = GetType(System.Collections.Generic.List(Of CustomTable))
        '
        'QuickView
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackgroundImage = My.Resources.Resources.Background
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(830, 510)
        Me.Controls.Add(Me.grdData)
        Me.Name = "QuickView"
        Me.ShowCancelButton = True
        Me.ShowOKButton = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Quick View"
        Me.Title = "Quick View"
        Me.Controls.SetChildIndex(Me.pnlFooter, 0)
        Me.Controls.SetChildIndex(Me.grdData, 0)
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CustomTableBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grdData As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents CustomTableBindingSource As System.Windows.Forms.BindingSource
End Class
