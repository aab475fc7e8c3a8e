''' <summary>
''' An IComparer for ListView items that sorts on the subitem at one column index. Compare picks
''' numeric, date, month-and-day or plain text ordering from the column header's Tag, which DataType
''' reads. Descending order comes from Flip reversing each ascending result. Items lacking that
''' subitem go to the front in ascending order. Comp is a field written on every call rather than a
''' local.
''' </summary>
Public Class ListViewSorter
    Implements System.Collections.IComparer

    ''' <summary>
    ''' A column index of -1 makes every pair compare equal, leaving the order unchanged.
    ''' </summary>
    Private col As Integer = 0
    ''' <summary>
    ''' Held as an Integer and tested only against SortOrder.Ascending (1), so 0, the default, or
    ''' any other value gives reversed order.
    ''' </summary>
    Private Ascending As Integer
    Private Comp As Integer

    Public Sub New()

    End Sub

    Public Sub New(ByVal Ascending As Integer)
        Me.Ascending = Ascending
    End Sub

    Public Sub New(ByVal column As Integer, ByVal Ascending As Integer)
        Me.col = column
        Me.Ascending = Ascending
    End Sub

    Public ReadOnly Property Column() As Integer
        Get
            Return col
        End Get
    End Property

    Public ReadOnly Property SortOrder() As SortOrder
        Get
            Return Ascending
        End Get
    End Property

    ''' <summary>
    ''' Returns the header Tag when it is set and its exact type is not KPI, otherwise Nothing.
    ''' </summary>
    Private Function Field(ByVal lvi As ListViewItem) As IField
        If Not (lvi.ListView.Columns(col).Tag Is Nothing) Then
            If lvi.ListView.Columns(col).Tag.GetType IsNot GetType(KPI) Then
                Return lvi.ListView.Columns(col).Tag
            End If
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' An unset or KPI header Tag yields Character, so KPI columns and untagged columns use the
    ''' numeric-or-text path below.
    ''' </summary>
    Private Function DataType(ByVal lvi As ListViewItem) As IField.DataTypes
        If Not (lvi.ListView.Columns(col).Tag Is Nothing) Then
            If lvi.ListView.Columns(col).Tag.GetType IsNot GetType(KPI) Then
                Return CType(lvi.ListView.Columns(col).Tag, IField).DataType
            End If
        End If

        Return IField.DataTypes.Character

    End Function

    ''' <summary>
    ''' A negative result puts x before y, and a positive one puts it after.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        If col = -1 Then
            Return 0
        Else
            ' If both items lack the subitem they are equal. If only x lacks it, x sorts first
            ' when ascending and last otherwise. The next branch mirrors this for y.
            If CType(x, ListViewItem).SubItems.Count <= col Then
                If CType(y, ListViewItem).SubItems.Count <= col Then
                    Return 0
                ElseIf Ascending = SortOrder.Ascending Then
                    Return -1
                Else
                    Return 1
                End If
            ElseIf CType(y, ListViewItem).SubItems.Count <= col Then
                If Ascending = SortOrder.Ascending Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                'Compare them
                If (DataType(CType(x, ListViewItem)) <> CType(-1, IField.DataTypes) AndAlso DataType(CType(x, ListViewItem)) <> IField.DataTypes.DateOnly AndAlso DataType(CType(x, ListViewItem)) <> IField.DataTypes.DateTime AndAlso DataType(CType(x, ListViewItem)) <> IField.DataTypes.AnnualEvent) Then
                    Dim stringx As String = CType(x, ListViewItem).SubItems(col).Text
                    Dim stringy As String = CType(y, ListViewItem).SubItems(col).Text

                    ' Stripping "$", "," and "%" lets formatted amounts parse. For example,
                    ' "$1,200" against "950" becomes 1200 against 950, giving 1, which becomes -1
                    ' when not ascending.
                    Dim localTestStringX As String = stringx.Replace("$", "")
                    localTestStringX = localTestStringX.Replace(",", "")
                    localTestStringX = localTestStringX.Replace("%", "")

                    Dim localTestStringY As String = stringy.Replace("$", "")
                    localTestStringY = localTestStringY.Replace(",", "")
                    localTestStringY = localTestStringY.Replace("%", "")

                    If IsNumeric(localTestStringX) And IsNumeric(localTestStringY) Then
                        'Do the math
                        Comp = CompareNum(Double.Parse(localTestStringX), Double.Parse(localTestStringY))
                        If Ascending = SortOrder.Ascending Then
                            Return Comp
                        Else
                            Return Flip(Comp)
                        End If
                    Else
                        Try
                            Dim strX As String = CType(x, ListViewItem).SubItems(col).Text
                            Dim strY As String = CType(y, ListViewItem).SubItems(col).Text

                            ' Text without a slash is rejected before DateTime.Parse. The throw,
                            ' like a failed parse, lands in the Catch, which compares the raw
                            ' text.
                            If strX.IndexOf("/") = -1 OrElse strY.IndexOf("/") = -1 Then
                                Throw New Exception("Input was not in a correct format.")
                            End If

                            Comp = DateTime.Compare(DateTime.Parse(CType(x, ListViewItem).SubItems(col).Text), DateTime.Parse(CType(y, ListViewItem).SubItems(col).Text))
                            If Ascending = SortOrder.Ascending Then
                                Return Comp
                            Else
                                Return Flip(Comp)
                            End If
                        Catch
                            Comp = String.Compare(CType(x, ListViewItem).SubItems(col).Text, CType(y, ListViewItem).SubItems(col).Text)
                            If Ascending = SortOrder.Ascending Then
                                Return Comp
                            Else
                                Return Flip(Comp)
                            End If
                        End Try
                    End If
                ElseIf DataType(CType(x, ListViewItem)) = IField.DataTypes.AnnualEvent Then
                    Dim stringx As String = CType(x, ListViewItem).SubItems(col).Text
                    Dim stringy As String = CType(y, ListViewItem).SubItems(col).Text

                    Dim datex As DateTime
                    Dim datey As DateTime

                    ' Unparsable text becomes the same fixed early date, so such entries tie with
                    ' each other and sort before later parsed dates when ascending.
                    If Not DateTime.TryParse(stringx, datex) Then
                        datex = New DateTime(1900, 1, 1)
                    End If

                    If Not DateTime.TryParse(stringy, datey) Then
                        datey = New DateTime(1900, 1, 1)
                    End If

                    ' The year is ignored. Entries are ordered by month, then by day of month, so
                    ' a March entry of any year precedes a July one.
                    If datex.Month < datey.Month Then
                        Comp = -1
                    ElseIf datex.Month > datey.Month Then
                        Comp = 1
                    Else
                        If datex.Day < datey.Day Then
                            Comp = -1
                        ElseIf datex.Day > datey.Day Then
                            Comp = 1
                        Else
                            Comp = 0
                        End If
                    End If

                    If Ascending = SortOrder.Ascending Then
                        Return Comp
                    Else
                        Return Flip(Comp)
                    End If
                Else
                    Dim stringx As String = CType(x, ListViewItem).SubItems(col).Text
                    Dim stringy As String = CType(y, ListViewItem).SubItems(col).Text

                    Dim datex As DateTime
                    Dim datey As DateTime

                    ' The same fixed-date fallback as above applies here before the full
                    ' date-and-time comparison.
                    If Not DateTime.TryParse(stringx, datex) Then
                        datex = New DateTime(1900, 1, 1)
                    End If

                    If Not DateTime.TryParse(stringy, datey) Then
                        datey = New DateTime(1900, 1, 1)
                    End If

                    Comp = DateTime.Compare(datex, datey)
                    If Ascending = SortOrder.Ascending Then
                        Return Comp
                    Else
                        Return Flip(Comp)
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns -1, 0 or 1 by the ordering of the two parsed numbers.
    ''' </summary>
    Private Function CompareNum(ByVal x As Double, ByVal y As Double) As Integer
        If x < y Then
            Return -1
        ElseIf x = y Then
            Return 0
        ElseIf x > y Then
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Only 1 and -1 are swapped. 0 and any other value come back unchanged.
    ''' </summary>
    Private Function Flip(ByVal Num As Integer) As Integer
        If Num = 1 Then
            Return -1
        ElseIf Num = -1 Then
            Return 1
        Else
            Return Num
        End If
    End Function

End Class
