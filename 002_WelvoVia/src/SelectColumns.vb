''' <summary>
''' Lets the user pick and order columns from the fields of an IDataComponent, using two list views:
''' lstColumns holds the fields still available and lstSelectedColumns holds the chosen ones. Each
''' list item carries its IField in Tag, and the add, remove and double-click handlers move items
''' between the lists rather than rebuilding them. On load, columns already in the passed list of
''' ListColumn are matched by table and display name and moved across through the add handler. The
''' caller reads the final order through GetListOfSelectedColumns after the form closes.
''' </summary>
Public Class SelectColumns

    Private _DataComponent As IDataComponent
    ''' <summary>
    ''' Optional list of ListColumn objects whose fields start on the selected side; Nothing means
    ''' nothing is preselected.
    ''' </summary>
    Private _ExistingColumns As ArrayList

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Only stores the inputs, since the lists are filled later in the Load handler.
    ''' </summary>
    Public Sub New(ByVal DataComponent As IDataComponent, ByVal ExistingColumns As ArrayList)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        _DataComponent = DataComponent
        _ExistingColumns = ExistingColumns

    End Sub

    Private ReadOnly Property DataComponent() As IDataComponent
        Get
            Return Me._DataComponent
        End Get
    End Property


    Private ReadOnly Property ExistingColumns() As ArrayList
        Get
            Return Me._ExistingColumns
        End Get
    End Property


    Private Sub SelectColumns_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim li As Windows.Forms.ListViewItem
        ' Item text joins table and display name with " - ", for example Contact - Name, while Tag
        ' keeps the IField so later steps never parse the text.
        For Each f As IField In DataComponent.Fields
            li = lstColumns.Items.Add(f.Table & " - " & f.DisplayName)
            li.Tag = f
        Next

        If ExistingColumns Is Nothing = False Then
            For Each lc As ListColumn In ExistingColumns
                For Each item As Windows.Forms.ListViewItem In lstColumns.Items
                    ' Matching compares display name and table rather than object identity, so a
                    ' saved column pairs with an equal field from this DataComponent.
                    If CType(item.Tag, IField).DisplayName = lc.Field.DisplayName AndAlso CType(item.Tag, IField).Table = lc.Field.Table Then
                        item.Selected = True
                        ' The add handler moves every selected item in lstColumns, not just this
                        ' one.
                        btnAdd_Click(Nothing, Nothing)
                    End If
                Next
            Next
        End If
    End Sub


    Public Function GetListOfSelectedColumns() As ArrayList
        Dim retCols As New ArrayList

        For Each item As Windows.Forms.ListViewItem In lstSelectedColumns.Items
            ' Order follows lstSelectedColumns as arranged by the move buttons, and every column
            ' gets the same fixed 100 as its second argument.
            retCols.Add(New ListColumn(CType(item.Tag, IField), 100))
        Next

        Return retCols
    End Function


    ''' <summary>
    ''' OK and Cancel both just close without setting DialogResult, so the selection is still
    ''' readable after either.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Me.Close()
    End Sub


    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        ' Moves the ListViewItem itself, so its text and Tag travel with it.
        For Each item As Object In lstColumns.SelectedItems
            lstColumns.Items.Remove(item)
            lstSelectedColumns.Items.Add(item)
        Next
    End Sub


    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        For Each item As Object In lstSelectedColumns.SelectedItems
            lstSelectedColumns.Items.Remove(item)
            lstColumns.Items.Add(item)
        Next
    End Sub


    Private Sub btnMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveUp.Click
        ' Only a single selection moves; for example, the item at index 2 is removed and
        ' reinserted at 1, while index 0 stays put.
        If lstSelectedColumns.SelectedItems.Count = 1 Then
            Dim i As Integer = lstSelectedColumns.SelectedItems.Item(0).Index
            If i <> 0 Then
                Dim temp As Object = lstSelectedColumns.SelectedItems.Item(0)
                lstSelectedColumns.Items.Remove(lstSelectedColumns.SelectedItems.Item(0))
                lstSelectedColumns.Items.Insert(i - 1, temp)
            End If
        End If
        ' Runs even when nothing moved, handing focus back to the list after the button click.
        lstSelectedColumns.Focus()
    End Sub


    Private Sub btnMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMoveDown.Click
        If lstSelectedColumns.SelectedItems.Count = 1 Then
            Dim i As Integer = lstSelectedColumns.SelectedItems.Item(0).Index
            ' The last index is Items.Count - 1, so with 4 items index 3 stays while index 1 goes
            ' to 2.
            If i <> lstSelectedColumns.Items.Count - 1 Then
                Dim temp As Object = lstSelectedColumns.SelectedItems.Item(0)
                lstSelectedColumns.Items.Remove(lstSelectedColumns.SelectedItems.Item(0))
                lstSelectedColumns.Items.Insert(i + 1, temp)
            End If
        End If
        lstSelectedColumns.Focus()
    End Sub


    Private Sub lstColumns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstColumns.DoubleClick
        ' A double-click acts only on one selected item.
        If Me.lstColumns.SelectedItems.Count = 1 Then
            btnAdd_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lstSelectedColumns_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSelectedColumns.DoubleClick
        If Me.lstSelectedColumns.SelectedItems.Count = 1 Then
            btnRemove_Click(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns true if the column is not available to be used in this interface
    ''' </summary>
    ''' <param name="ItemToCheck"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function IsForbidden(ByVal ItemToCheck As String) As Boolean

        Dim ForbiddenItems() As String = {"Activity-AccessorName", "Activity-IsAlarmCleared", "Activity-HasAttachment", "Activity-BannerColor", "Activity-CalendarAccessLevel", "Activity-StartTime", _
                    "Activity-DurationDaysUp", "Activity-EndTime", "Activity-ListDisplayOccurEndTime", "Activity-IsEvent", "Activity-IsAlarmed", "Activity-IsInvitationAcknowledged", _
                    "Activity-IsExternal", "Activity-IsLoggedUserOrganizer", "Activity-OccurEndTime", "Activity-IsOrganizersInstance", "Activity-OriginalTime", "Activity-RecurDay", "Activity-RecurDayType", _
                    "Activity-RecurEndDate", "Activity-IsRecurEndless", "Activity-RecurFreq", "Activity-RecurModifier", "Activity-RecurMonth", _
                    "Activity-RecurPeriod", "Activity-IsRecurringEvent", "Activity-SourceId", "Activity-ListDisplayOccurTime", "Activity-IsTimeless", "Activity-UseAllDayBanner", _
                    "History-AttachmentFileExtension", "History-AttachmentFileType", "History-AttachmentFileName", "History-AttachmentFileSize", "History-AttachmentFileSizeDisplay", _
                    "Contact-VWT_CONTACTACCESS.ACCESS_LEVEL", "Note-ContactCount", "Note-DisplayTime"}

        For Each i As String In ForbiddenItems
            ' The text before the first hyphen is dropped, so Activity-StartTime matches the plain
            ' name StartTime regardless of table, and the Contact entry compares its whole dotted
            ' remainder.
            If i.Substring(i.IndexOf("-") + 1) = ItemToCheck Then Return True
        Next
        Return False
    End Function

End Class
