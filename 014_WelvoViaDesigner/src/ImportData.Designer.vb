Imports Infragistics.Win.UltraWinGrid
Imports System.Windows.Forms
Imports Act.UI
Imports Infragistics.Win
Imports Act.UI.Core
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportData
    Inherits WelvoVia.Designer.BaseDialog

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

    Friend WithEvents tabMain As Infragistics.Win.UltraWinTabControl.UltraTabControl
    Friend WithEvents UltraTabSharedControlsPage1 As Infragistics.Win.UltraWinTabControl.UltraTabSharedControlsPage
    Friend WithEvents tabStart As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnPrevious As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents tabSelectDataSource As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents tabSelectEntity As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents tabDataMap As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents tabMatch As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents UltraTabPageControl5 As Infragistics.Win.UltraWinTabControl.UltraTabPageControl
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents txtSourceFile As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboEntities As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboMapFieldDescriptors As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents gridMap As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cboMatchSourceFields As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboMatchContactFields As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cboMatchCompanyFields As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents cboMatchGroupFields As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents DataMapItemBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents DataMapItemBindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents DataMapItemBindingSource2 As System.Windows.Forms.BindingSource
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBar1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl1 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBar2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl2 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents expParentMatching As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents GridContactMatch As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents btnAddContactMatch As System.Windows.Forms.Button
    Friend WithEvents UltraExplorerBarContainerControl5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents btnAddCompanyMatch As System.Windows.Forms.Button
    Friend WithEvents gridCompanyMatch As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraExplorerBarContainerControl6 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents btnAddGroupMatch As System.Windows.Forms.Button
    Friend WithEvents gridGroupMatch As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraExplorerBar3 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl7 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents UltraExplorerBar4 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl8 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents UltraExplorerBar5 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBar
    Friend WithEvents UltraExplorerBarContainerControl9 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents txtNumRecordsToImport As System.Windows.Forms.NumericUpDown
    Friend WithEvents optImportFirstXXRecords As System.Windows.Forms.RadioButton
    Friend WithEvents optImportAll As System.Windows.Forms.RadioButton
    Friend WithEvents UltraExplorerBarContainerControl10 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents optSkip As System.Windows.Forms.RadioButton
    Friend WithEvents optUpdate As System.Windows.Forms.RadioButton
    Friend WithEvents optReplace As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtConnectionString As System.Windows.Forms.TextBox
    Friend WithEvents btnChooseDataSource As System.Windows.Forms.Button
    Friend WithEvents optCSV As System.Windows.Forms.RadioButton
    Friend WithEvents optOtherDataSource As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSelectStatement As System.Windows.Forms.TextBox
    Friend WithEvents UltraExplorerBarContainerControl11 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl12 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl13 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents btnBrowseDataMap As System.Windows.Forms.Button
    Friend WithEvents txtDataMapPath As System.Windows.Forms.TextBox
    Friend WithEvents optCreateNewDataMap As System.Windows.Forms.RadioButton
    Friend WithEvents optLoadDataMap As System.Windows.Forms.RadioButton
    Friend WithEvents UltraExplorerBarContainerControl14 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents btnSaveMap As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents UltraExplorerBarContainerControl15 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents grdPreview As DataGridView
    Friend WithEvents btnPreview As Button
    Friend WithEvents Label13 As Label
    Friend WithEvents UltraExplorerBarContainerControl16 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents Label14 As Label
    Friend WithEvents UltraExplorerBarContainerControl17 As Infragistics.Win.UltraWinExplorerBar.UltraExplorerBarContainerControl
    Friend WithEvents btnAddOpportunityMatch As Button
    Friend WithEvents gridOpportunityMatch As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents cboMatchOpportunityFields As Infragistics.Win.UltraWinEditors.UltraComboEditor
    Friend WithEvents lblDatamapWarning As Label

    Private _MetadataManager As MetaDataManager
    Private _PreviousTab As Infragistics.Win.UltraWinTabControl.UltraTab
    Private _NextTab As Infragistics.Win.UltraWinTabControl.UltraTab
    Private frmImportLog As ImportLog
    Private IH As ImportHelper
    Private swLog As StreamWriter
End Class
