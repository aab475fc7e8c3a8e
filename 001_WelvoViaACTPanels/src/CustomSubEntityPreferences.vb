' Lets the user pick a custom sub-entity and optional date and field filters for a
' CustomSubEntityInfo component, then writes those choices back to it. The host hands the
' component in through SetComponent before the form loads. Load binds the entity list, whose
' selection handler rebuilds the column and date-field lists from that entity's field descriptors.
' Load then restores the saved date field, column, operator and value into those lists. Picking a
' column refills the operator list by the column's data type, and the OK handler copies the
' controls' state back into the component.
Imports WelvoVia.ComponentPreferences
Imports Act.Shared
Imports Act.Framework.Lookups
Imports Act.Framework.CustomEntities
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.Database
Imports Act.Framework.MutableEntities

''' -----------------------------------------------------------------------------
''' <summary>
''' This class serves as the control responsible for setting the component
''' preferences.
''' </summary>
''' <remarks>
''' <para>This control inherits from the BaseComponentProperties class.  It is
''' responsible for setting the component's preferences for operation.</para>
''' </remarks>
''' -----------------------------------------------------------------------------
Public Class CustomSubEntityPreferences : Inherits BaseComponentProperties

#Region " Member Variables "
  ''' <summary>
  ''' The component being edited, set only by SetComponent; every handler reads through it, so
  ''' SetComponent must run before the form loads.
  ''' </summary>
  Private _CustomSubEntityInfo As CustomSubEntityInfo 'Reference to the component
  Private _XML As String
  Private _Criteria() As Act.Framework.Lookups.Criteria
#End Region

  Public Sub New()

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

  End Sub

#Region " Properties "
  Private ReadOnly Property CustomSubEntityInfo() As CustomSubEntityInfo
    Get
      Return _CustomSubEntityInfo
    End Get
  End Property

  Public Property XML() As String
    Get
      Return _XML
    End Get
    Set(ByVal Value As String)
      _XML = Value
    End Set
  End Property

  Private Property Criteria() As Act.Framework.Lookups.Criteria()
    Get
      Return _Criteria
    End Get
    Set(ByVal Value As Act.Framework.Lookups.Criteria())
      _Criteria = Value
    End Set
  End Property
#End Region

#Region " Interface Implementations "
#Region " IPreferencePanel "
  Public Overrides Sub SetComponent(ByVal Component As IDataComponent)
    ' Any component that is not a CustomSubEntityInfo makes this cast throw, so the panel works
    ' only with that component type.
    _CustomSubEntityInfo = CType(Component, CustomSubEntityInfo)
  End Sub

#End Region
#End Region

#Region " Event Handlers "

  Private Sub CustomSubEntityInfoPreferences_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    'load the cboEntities control with the custom sub-entities

    Dim SubEntities() As CustomEntityDescriptor = ACTApp.CustomEntities.GetCustomSubEntities
    ' Binding a non-empty data source normally selects the first entity and raises
    ' SelectedIndexChanged, which fills cboColumn and cboDateField before the matching loops below
    ' read them.
    cboEntities.DataSource = SubEntities
    cboEntities.DisplayMember = "DisplayName"

    ' An empty or missing saved name leaves the first bound entity selected.
    If CustomSubEntityInfo.SubEntityName IsNot Nothing AndAlso _
      CustomSubEntityInfo.SubEntityName <> "" Then
      For Each SubEntityDescriptor As CustomEntityDescriptor In SubEntities
        If SubEntityDescriptor.Name = CustomSubEntityInfo.SubEntityName Then
          ' Changing the selection raises the entity handler again, so the column and date lists
          ' are rebuilt for the saved entity before they are matched below.
          cboEntities.SelectedItem = SubEntityDescriptor
        End If
      Next
    End If

    ' Cleared first; when checking chkFilterByDate changes its state, its handler refills both
    ' boxes from the saved text.
    dtFrom.Text = ""
    dtTo.Text = ""
    chkFilterByDate.Checked = CustomSubEntityInfo.FilterByDate
    If CustomSubEntityInfo.FilterByDate Then
      For Each FieldDescriptor As CustomEntityFieldDescriptor In cboDateField.Items
        ' The saved name may carry the table's display name and "$" as a prefix: with table
        ' "Orders", a saved "Orders$ShipDate" becomes "ShipDate" and matches that descriptor. The
        ' Contains test is a looser fallback, and with no Exit For a later matching item wins.
        If CustomSubEntityInfo.DateField IsNot Nothing AndAlso _
          (CustomSubEntityInfo.DateField.Name.Replace(CustomSubEntityInfo.CustomTable.DisplayName & "$", "") = FieldDescriptor.Name OrElse _
          CustomSubEntityInfo.DateField.Name.Contains(FieldDescriptor.Name)) Then
          cboDateField.SelectedItem = FieldDescriptor
        End If
      Next
    End If

    If CustomSubEntityInfo.Field IsNot Nothing Then
      For Each Field As ACTField In cboColumn.Items
        ' Only the display name is stripped here, with no "$", and Exit For keeps the first match.
        If Field.Name = CustomSubEntityInfo.Field.Name.Replace(CustomSubEntityInfo.CustomTable.DisplayName, "") Then
          cboColumn.SelectedItem = Field
          Exit For
        End If
      Next
      ' Checking the box runs its handler, which enables the column, operator and value controls.
      chkFilterByField.Checked = True
    Else
      chkFilterByField.Checked = False
    End If

    ' cboOperator is filled only by the column handler, so the saved operator is found only when
    ' the column chosen above produced a list that contains it.
    For Each [Operator] As String In cboOperator.Items
      If [Operator].ToString = CustomSubEntityInfo.Operator Then
        cboOperator.SelectedItem = [Operator]
      End If
    Next
    cboValue.Text = CustomSubEntityInfo.Value


  End Sub

  Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
    CustomSubEntityInfo.SubEntityName = CType(cboEntities.SelectedItem, CustomEntityDescriptor).Name

    If chkFilterByDate.Checked Then
      CustomSubEntityInfo.FilterByDate = True
      ' The date descriptor is wrapped in an ACTField tagged as a custom sub-entity field, the
      ' same wrapping used for cboColumn items.
      CustomSubEntityInfo.SetDateField(New ACTField(CType(cboDateField.SelectedItem, DBFieldDescriptor), Globals.ComponentTypes.CustomSubEntity))
      CustomSubEntityInfo.DateFrom = dtFrom.Text
      CustomSubEntityInfo.DateTo = dtTo.Text
    Else
      CustomSubEntityInfo.FilterByDate = False
      CustomSubEntityInfo.SetDateField(Nothing)
      ' With date filtering off, a relative default range is stored, so the next time the box is
      ' checked the date controls show "Last 30 Days" to "Today".
      CustomSubEntityInfo.DateFrom = "Last 30 Days"
      CustomSubEntityInfo.DateTo = "Today"
    End If

    If chkFilterByField.Checked Then
      CustomSubEntityInfo.Field = CType(cboColumn.SelectedItem, ACTField)
      CustomSubEntityInfo.Operator = CType(cboOperator.SelectedItem, String)
      CustomSubEntityInfo.Value = cboValue.Text
    Else
      ' A Nothing field makes Load leave chkFilterByField unchecked next time, since Load tests
      ' Field for Nothing.
      CustomSubEntityInfo.Field = Nothing
      CustomSubEntityInfo.Operator = ""
      CustomSubEntityInfo.Value = ""
    End If
  End Sub

  Private Sub cboEntities_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboEntities.SelectedIndexChanged
    If cboEntities.SelectedItem IsNot Nothing Then
      ' Title and the window caption follow the chosen entity, e.g. an entity shown as "Orders"
      ' gives "Orders Preferences".
      Title = CType(cboEntities.SelectedItem, CustomEntityDescriptor).DisplayName & " Preferences"
      Me.Text = Title
    End If

    Dim manager As CustomEntityManager(Of CustomSubEntity) = ACTApp.CustomEntities.GetSubEntityManager(Of CustomSubEntity)(cboEntities.SelectedItem)

    ' Both lists are rebuilt from this one descriptor array, so they describe the entity that is
    ' selected now.
    Dim Descriptors() As CustomEntityFieldDescriptor = manager.GetCustomEntityFieldDescriptors()

    cboColumn.Items.Clear()
    ' cboColumn holds ACTField wrappers while cboDateField holds raw descriptors; Load and
    ' btnOk_Click cast each list's items to match.
    For Each Descriptor As DBFieldDescriptor In Descriptors
      Dim Field As New ACTField(Descriptor, Globals.ComponentTypes.CustomSubEntity)
      cboColumn.Items.Add(Field)
    Next
    cboColumn.DisplayMember = "DisplayName"

    cboDateField.Items.Clear()
    cboDateField.DisplayMember = "DisplayName"

    For Each SubEntityFieldDescriptor As CustomEntityFieldDescriptor In Descriptors
      ' Only fields typed datetime or Date are offered as date fields.
      If SubEntityFieldDescriptor.ACTFieldType = FieldDataType.datetime OrElse _
 SubEntityFieldDescriptor.ACTFieldType = FieldDataType.Date Then
        cboDateField.Items.Add(SubEntityFieldDescriptor)
      End If
    Next

    If cboDateField.Items.Count > 0 Then
      ' The first date field is preselected, so OK has a field to save when date filtering is
      ' turned on without a choice.
      cboDateField.SelectedIndex = 0
    End If

  End Sub

  Private Sub cboColumn_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboColumn.SelectedIndexChanged
    cboOperator.Items.Clear()
    Dim Field As ACTField = CType(cboColumn.SelectedItem, ACTField)
    ' Character, Memo and other text-like types get "Contains" and "="; Numeric, Integer, Double,
    ' datetime, Date and ddlTable get "=", ">" and "<"; any other type leaves the operator list
    ' empty.
    Select Case Field.FieldDescriptor.ACTFieldType
      Case FieldDataType.Character, FieldDataType.Memo, FieldDataType.Picture, FieldDataType.ACTFields, _
        FieldDataType.ACTCriteria, FieldDataType.ddlFields, FieldDataType.HTML, FieldDataType.TextCriteria
        cboOperator.Items.Add("Contains")
        cboOperator.Items.Add("=")
      Case FieldDataType.Numeric, FieldDataType.Integer, FieldDataType.Double, FieldDataType.datetime, _
        FieldDataType.Date, FieldDataType.ddlTable
        cboOperator.Items.Add("=")
        cboOperator.Items.Add(">")
        cboOperator.Items.Add("<")
    End Select
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Dim [Operator] As Object = cboOperator.SelectedItem
    If [Operator] = "Contains" Then

    End If
  End Sub
#End Region


  Private Sub chkFilterByDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilterByDate.CheckedChanged
    ' The date controls follow the checkbox, and their values are saved by btnOk_Click only while
    ' it is checked.
    cboDateField.Enabled = chkFilterByDate.Checked
    dtFrom.Enabled = chkFilterByDate.Checked
    dtTo.Enabled = chkFilterByDate.Checked

    If chkFilterByDate.Checked Then
      ' The saved text, so that a relative range such as "Last 30 Days" stays relative after OK.
      dtFrom.Text = CustomSubEntityInfo.DateFrom(False)
      dtTo.Text = CustomSubEntityInfo.DateTo(False)
    End If
  End Sub

  Private Sub chkFilterByField_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFilterByField.CheckedChanged
    ' The field filter controls are enabled only while the box is checked, matching btnOk_Click,
    ' which saves their values only in that case.
    cboColumn.Enabled = chkFilterByField.Checked
    cboOperator.Enabled = chkFilterByField.Checked
    cboValue.Enabled = chkFilterByField.Checked
  End Sub
End Class
