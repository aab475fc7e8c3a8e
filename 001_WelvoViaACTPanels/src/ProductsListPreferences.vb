' Lets the user edit the list settings held in a ProductInfo object: the date field and range, the
' sales process, the open, won and lost flags, and the checked stages and products. SetComponent
' must run before the form loads, because Load reads every starting value from the ProductInfo it
' stores. Load fills the process and date-field choices, copies the saved values into the
' controls, then calls LoadStages to build the stage and product lists. Changing the process
' rebuilds both lists, and OK writes every control back into ProductInfo.
Imports System.ComponentModel
Imports Act.Framework
Imports Act.Framework.Search
Imports Act.Framework.Opportunities
Imports Act.Framework.ComponentModel
Imports Act.Framework.Database
Imports Act.UI

Public Class ProductsListPreferences
    Inherits BaseComponentProperties

    Private _ProductInfo As ProductInfo

    Public Sub New()

        Call Me.InitializeComponent()

    End Sub

#Region " Implementation "

    Private ReadOnly Property ProductInfo() As ProductInfo
        Get
            Return _ProductInfo
        End Get
    End Property

    Public Overrides Sub SetComponent(ByVal Component As IDataComponent)

        ' CType on a component of another class raises InvalidCastException here, not later at
        ' Load.
        _ProductInfo = CType(Component, ProductInfo)

    End Sub

#End Region

    Private Sub OpportunitiesListPreferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Process As Process
        Dim Desc As DBFieldDescriptor
        Dim Pos As Integer

        Me.cboProcess.Items.Clear()
        For Each Process In Globals.ACTApp.StageManager.Processes
            Me.cboProcess.Items.Add(Process.Name)
        Next

        For Each Desc In Globals.ACTApp.Opportunities.GetFieldDescriptors

            ' Only opportunity fields with type code 10 or 12 are offered, minus the one displayed
            ' as "Date". The entry whose display name equals the saved name becomes selected.
            If Desc.ACTFieldType = CType(10, FieldDataType) OrElse Desc.ACTFieldType = CType(12, FieldDataType) Then
                If Desc.DisplayName <> "Date" Then
                    Pos = Me.cboDateField.Items.Add(New ACTField(Desc, Globals.ComponentTypes.Opportunity))
                    If Me.ProductInfo.DateFieldDescriptorName = Desc.DisplayName Then
                        Me.cboDateField.SelectedIndex = Pos
                    End If
                End If
            End If

        Next
        ' With no saved match, index 3 is used, which is the fourth qualifying field added.
        If Me.cboDateField.SelectedIndex = -1 Then
            Me.cboDateField.SelectedIndex = 3
        End If

        Me.dfFrom.Text = Me.ProductInfo.DateFrom(False)
        Me.dfTo.Text = Me.ProductInfo.DateTo(False)

        Me.cboProcess.Text = Me.ProductInfo.Process
        ' An empty saved process leaves the combo blank, so the first process is picked whenever
        ' one exists.
        If Me.cboProcess.Text = "" AndAlso Me.cboProcess.Items.Count > 0 Then Me.cboProcess.SelectedIndex = 0
        Me.chkOpen.Checked = Me.ProductInfo.ShowOpen
        Me.chkWon.Checked = Me.ProductInfo.ShowWon
        Me.chkLost.Checked = Me.ProductInfo.ShowLost
        ' At least one status stays checked: with all three off, Open is turned on.
        If Not Me.chkOpen.Checked AndAlso
            Not Me.chkWon.Checked AndAlso
            Not Me.chkLost.Checked Then
            Me.chkOpen.Checked = True
        End If

        Me.LoadStages()

    End Sub

    Private Sub LoadStages()

        Dim Index As Integer
        Dim Process As Process
        Dim Stage As Stage
        Dim Products As ProductList
        Dim Product As Product

        Me.lstStages.List.Items.Clear()

        ' Stages come from the process whose name equals the combo text. With no match the stage
        ' list stays empty, but the saved stages are still applied below.
        Index = Me.FindProcess(Me.cboProcess.Text)
        If Index <> -1 Then
            Process = Globals.ACTApp.StageManager.Processes(Index)
            For Each Stage In Process
                Me.lstStages.AddItem(Stage.Name)
            Next
        End If
        Me.lstStages.SetChecked(Me.ProductInfo.Stages)
        ' If no saved stage is present, every stage is selected.
        If Me.lstStages.List.CheckedItems.Count = 0 Then Me.lstStages.SelectAll()

        Me.lstProducts.List.Items.Clear()
        Products = Globals.ACTApp.Products.GetProducts(Nothing)
        For Each Product In Products
            Me.lstProducts.AddItem(Product.Name)
        Next
        ' Products get no such fallback, so an empty saved set leaves every product unchecked.
        Me.lstProducts.SetChecked(Me.ProductInfo.Products)

    End Sub

    ''' <summary>
    ''' Searches by exact name and returns the first matching index, or -1 if none matches.
    ''' </summary>
    Private Function FindProcess(ByVal Process As String) As Integer

        Dim Counter As Int64
        Dim Pr As Process

        For Counter = 0 To Globals.ACTApp.StageManager.Processes.Length - 1
            Pr = Globals.ACTApp.StageManager.Processes(CInt(Counter))
            If Pr.Name = Process Then
                Return CInt(Counter)
            End If
        Next

        Return -1

    End Function

#Region " Save "

    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click

        Me.ProductInfo.SetDateField(CType(Me.cboDateField.SelectedItem, ACTField))

        Me.ProductInfo.DateFrom = Me.dfFrom.Text
        Me.ProductInfo.DateTo = Me.dfTo.Text
        Me.ProductInfo.Process = Me.cboProcess.Text
        Me.ProductInfo.ShowOpen = Me.chkOpen.Checked
        Me.ProductInfo.ShowWon = Me.chkWon.Checked
        Me.ProductInfo.ShowLost = Me.chkLost.Checked
        Me.ProductInfo.Stages = Me.lstStages.GetChecked
        Me.ProductInfo.Products = Me.lstProducts.GetChecked

    End Sub

#End Region

    ''' <summary>
    ''' LoadStages re-applies the saved stages and products, so checks changed since load are lost
    ''' when the process changes.
    ''' </summary>
    Private Sub cboProcess_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProcess.SelectedIndexChanged

        Me.LoadStages()

    End Sub

End Class
