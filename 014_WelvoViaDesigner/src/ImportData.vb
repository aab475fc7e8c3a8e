' Runs a step-by-step import dialog: the user moves through tabs named Start, DataSource, Entity,
' Match and DataMap, and then the import runs. The Next button first checks or loads data for the
' current tab, then moves to whatever NextTab holds. When the button's caption is not "Next >>",
' it runs Import, reports completion and closes instead. The checks store their results on the
' ImportHelper IH (the source DataSet, the loaded data map, the match rules); if a check fails,
' NextTab is set to the current tab so the user stays where they are.
Imports System.ComponentModel
Imports Act.Framework.ComponentModel
Imports Act.UI
Imports Act.UI.Core

Partial Public Class ImportData
    Inherits WelvoVia.Designer.BaseDialog

    Private _ParentMatchDropdown As New System.Collections.Hashtable
    Private NewRecords As Long = 0
    Private UpdatedRecords As Long = 0
    Private NoFieldChanges As Long = 0
    Private NoMainEntityFound As Long = 0

    ''' <summary>
    ''' InitializeComponent must run first so the designer's controls exist. IH and _MetadataManager
    ''' are built from the same MetadataManager.
    ''' </summary>
    Public Sub New(ByVal MetadataManager As MetaDataManager)


        ' This call is required by designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        IH = New ImportHelper(MetadataManager)
        _MetadataManager = MetadataManager
    End Sub

    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    Public Property PreviousTab() As Infragistics.Win.UltraWinTabControl.UltraTab
        Get
            Return _PreviousTab
        End Get
        Set(ByVal value As Infragistics.Win.UltraWinTabControl.UltraTab)
            _PreviousTab = value
        End Set
    End Property

    ''' <summary>
    ''' BeforeTabChange rewrites this to the current tab when a check fails, because btnNext_Click
    ''' selects whatever it holds straight after.
    ''' </summary>
    Public Property NextTab() As Infragistics.Win.UltraWinTabControl.UltraTab
        Get
            Return _NextTab
        End Get
        Set(ByVal value As Infragistics.Win.UltraWinTabControl.UltraTab)
            _NextTab = value
        End Set
    End Property


    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click

        ' Only the exact caption "Next >>" moves forward; any other caption is treated as the last
        ' step and starts the import.
        If btnNext.Text = "Next >>" Then

            ' This runs with the old tab's name before the switch, so it can redirect NextTab
            ' before the next line reads it.
            BeforeTabChange(tabMain.SelectedTab.Text)
            tabMain.SelectedTab = NextTab
            AfterTabChange(tabMain.SelectedTab.Text)

        Else
            ' The success message and Close are reached only if Import returns without throwing.
            Import()

            MsgBox("Import Complete.", MsgBoxStyle.Information)
            Me.Close()

        End If

    End Sub

    Private Sub btnPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrevious.Click

        ' Going back runs no checks; only AfterTabChange runs, for the tab being entered.
        tabMain.SelectedTab = PreviousTab
        AfterTabChange(tabMain.SelectedTab.Text)

    End Sub


    ''' <summary>
    ''' Cases are matched on the tab's visible Text, so renaming a tab caption silently drops its
    ''' checks. Start and DataMap have no checks.
    ''' </summary>
    Private Sub BeforeTabChange(ByVal TabName As String)
        Select Case TabName
            Case "Start"

            Case "DataSource"

                If optCSV.Checked Then
                    ' Trim makes a path of only spaces count as empty.
                    If Trim(txtSourceFile.Text) = "" Then
                        MsgBox("You must select a valid file")
                    Else
                        IH.DataSet = IH.ReadCSVintoDataSet(txtSourceFile.Text)
                        ' The title shows only the file name; for example, a source of
                        ' C:\in\data.csv gives "Import: data.csv".
                        Me.Text = "Import: " & System.IO.Path.GetFileName(txtSourceFile.Text)
                    End If
                Else
                    Dim con As System.Data.OleDb.OleDbConnection
                    Dim da As System.Data.OleDb.OleDbDataAdapter
                    ' The outer Catch for ArgumentException handles a malformed connection string
                    ' from the OleDbConnection constructor, while the inner Try covers failures in
                    ' Fill.
                    Try
                        ' Mono has no OLE DB; an OleDb object made there ends the program when it is finalized.
                        If Type.GetType("Mono.Runtime") IsNot Nothing Then Throw New PlatformNotSupportedException()
                        con = New System.Data.OleDb.OleDbConnection(txtConnectionString.Text)
                        da = New System.Data.OleDb.OleDbDataAdapter(txtSelectStatement.Text, con)
                        Try

                            ' A new DataSet is assigned before Fill, so a failed Fill leaves an
                            ' empty DataSet rather than Nothing; the Catch's NextTab reset is what
                            ' keeps the user here.
                            IH.DataSet = New DataSet
                            da.Fill(IH.DataSet)

                        Catch ex As Exception
                            MsgBox("Invalid data source or select statement.  " & ex.Message)
                            NextTab = tabMain.SelectedTab
                        End Try
                    Catch exp As ArgumentException
                        MsgBox(exp.Message)
                        NextTab = tabMain.SelectedTab
                    Catch ex As Exception
                        MsgBox("Invalid data source or select statement.  " & ex.Message)
                        NextTab = tabMain.SelectedTab
                    End Try
                End If
                ' This last guard holds the wizard on this tab whenever no DataSet was produced,
                ' for example when the CSV path was blank.
                If IH.DataSet Is Nothing Then
                    NextTab = tabMain.SelectedTab
                End If

            Case "Entity"
                ' Each parent-matching group is shown only if the chosen custom table allows links
                ' to that entity type.
                If optCreateNewDataMap.Checked Then
                    If Not IH.CustomTable Is Nothing Then
                        If IH.CustomTable.AllowedLinkToContact Then
                            expParentMatching.Groups.Item("Contact").Visible = True
                        Else
                            expParentMatching.Groups.Item("Contact").Visible = False
                        End If
                        If IH.CustomTable.AllowedLinkToCompany Then
                            expParentMatching.Groups.Item("Company").Visible = True
                        Else
                            expParentMatching.Groups.Item("Company").Visible = False
                        End If
                        If IH.CustomTable.AllowedLinkToGroup Then
                            expParentMatching.Groups.Item("Group").Visible = True
                        Else
                            expParentMatching.Groups.Item("Group").Visible = False
                        End If
                        If IH.CustomTable.AllowedLinkToOpportunity Then
                            expParentMatching.Groups.Item("Opportunity").Visible = True
                        Else
                            expParentMatching.Groups.Item("Opportunity").Visible = False
                        End If
                    Else
                        MsgBox("You must select an entity to import into.")

                        NextTab = tabMain.SelectedTab
                    End If
                ElseIf optLoadDataMap.Checked Then
                    Dim CT As CustomTable
                    ' After the map loads, the combo is pointed at the entity whose DisplayName
                    ' matches the map's table; with no match, the selection is left unchanged.
                    IH.LoadDataMap(txtDataMapPath.Text)
                    For Each CT In cboEntities.Items
                        If CT.DisplayName = IH.CustomTable.DisplayName Then
                            cboEntities.SelectedItem = CT
                        End If
                    Next

                End If

            Case "Match"

                ' At least one rule is needed in any one of the four match lists before the user
                ' can move on.
                If IH.ContactMatch.Count = 0 AndAlso IH.CompanyMatch.Count = 0 AndAlso IH.GroupMatch.Count = 0 AndAlso IH.OpportunityMatch.Count = 0 Then
                    MsgBox("You must create match rules")
                    NextTab = tabMain.SelectedTab
                End If

            Case "DataMap"

        End Select
    End Sub


End Class
