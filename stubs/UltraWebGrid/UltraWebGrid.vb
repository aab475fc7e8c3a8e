' Stand-in for Infragistics.WebUI.UltraWebGrid: a grid that renders its data source as an HTML
' table, with a check box per row for the selection, header links that sort, pager links and a
' post-back on a row's double-click. Its columns and rows live in the view state.
Imports System.Data
Imports System.Web.UI
Imports System.Web.UI.WebControls

Namespace Infragistics.WebUI.UltraWebGrid

    Public Class UltraWebGrid
        Inherits WebControl
        Implements IPostBackEventHandler, IPostBackDataHandler

        Public Event DblClick(ByVal sender As Object, ByVal e As ClickEventArgs)
        Public Event InitializeDataSource(ByVal sender As Object, ByVal e As UltraGridEventArgs)
        Public Event PageIndexChanged(ByVal sender As Object, ByVal e As PageEventArgs)
        Public Event SortColumn(ByVal sender As Object, ByVal e As SortColumnEventArgs)

        Public Property DataSource As Object
        ''' <summary>Rows shown a page; 0 shows all.</summary>
        Public Property PageSize As Integer
        ''' <summary>
        ''' The single band's DataKeyField is kept but never read in this stub, so rows carry no
        ''' data key, unlike the Infragistics grid.
        ''' </summary>
        Public ReadOnly Property Bands As New List(Of UltraGridBand) From {New UltraGridBand}
        Public ReadOnly Property Columns As New List(Of UltraGridColumn)
        Public ReadOnly Property Rows As New List(Of UltraGridRow)

        Private PageIndex As Integer
        Private SortIndex As Integer = -1
        Private SortDescending As Boolean

        Public Overrides Sub DataBind()
            Columns.Clear()
            Rows.Clear()
            Dim table As DataTable = Nothing
            ' Only a DataSet (its first table) or a DataTable binds in this stub. Any other data
            ' source, such as a DataView or a list, leaves the grid with no columns or rows,
            ' whereas the Infragistics grid binds those too.
            If TypeOf DataSource Is DataSet AndAlso CType(DataSource, DataSet).Tables.Count > 0 Then table = CType(DataSource, DataSet).Tables(0)
            If TypeOf DataSource Is DataTable Then table = CType(DataSource, DataTable)
            If table Is Nothing Then Return
            For Each c As DataColumn In table.Columns
                Columns.Add(New UltraGridColumn With {.Key = c.ColumnName, .Caption = c.Caption})
            Next
            Dim view As New DataView(table)
            If SortIndex >= 0 AndAlso SortIndex < table.Columns.Count Then view.Sort = "[" & table.Columns(SortIndex).ColumnName & "]" & If(SortDescending, " DESC", "")
            For Each r As DataRowView In view
                Dim row As New UltraGridRow
                For Each c As DataColumn In table.Columns
                    ' Each value is stored only as its Convert.ToString text. Cells here have no
                    ' typed Value as the library's cells do, so every value reads back as a
                    ' string, both here and after a post-back.
                    row.Cells.Add(New UltraGridCell With {.Text = Convert.ToString(r(c.ColumnName))})
                Next
                Rows.Add(row)
            Next
            If PageSize > 0 AndAlso PageIndex * PageSize >= Rows.Count Then PageIndex = 0
        End Sub

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            MyBase.OnInit(e)
            Page.RegisterRequiresPostBack(Me)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            ' The grid asks for its data when it has none: on the first request, and on a post-back
            ' that came without rows.
            If Not Page.IsPostBack OrElse Rows.Count = 0 Then RaiseEvent InitializeDataSource(Me, New UltraGridEventArgs)
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            Page.ClientScript.GetPostBackEventReference(Me, "")
        End Sub

        Protected Overrides Function SaveViewState() As Object
            Dim cols As New List(Of String())
            For Each c As UltraGridColumn In Columns
                cols.Add(New String() {c.Key, c.Caption, c.Hidden.ToString})
            Next
            Dim rowsText As New List(Of String())
            For Each r As UltraGridRow In Rows
                rowsText.Add(r.Cells.Select(Function(c) c.Text).ToArray)
            Next
            Return New Object() {MyBase.SaveViewState(), cols.ToArray, rowsText.ToArray, PageIndex, SortIndex, SortDescending}
        End Function

        Protected Overrides Sub LoadViewState(ByVal savedState As Object)
            Dim s As Object() = CType(savedState, Object())
            MyBase.LoadViewState(s(0))
            Columns.Clear()
            For Each c As String() In CType(s(1), String()())
                Columns.Add(New UltraGridColumn With {.Key = c(0), .Caption = c(1), .Hidden = CBool(c(2))})
            Next
            Rows.Clear()
            For Each texts As String() In CType(s(2), String()())
                Dim row As New UltraGridRow
                For Each t As String In texts
                    row.Cells.Add(New UltraGridCell With {.Text = t})
                Next
                Rows.Add(row)
            Next
            PageIndex = CInt(s(3))
            SortIndex = CInt(s(4))
            SortDescending = CBool(s(5))
        End Sub

        ''' <summary>The posted check boxes are the selected rows.</summary>
        Public Function LoadPostData(ByVal postDataKey As String, ByVal postCollection As Specialized.NameValueCollection) As Boolean Implements IPostBackDataHandler.LoadPostData
            Dim selected As String() = If(postCollection(UniqueID & "$sel"), "").Split(","c)
            For i As Integer = 0 To Rows.Count - 1
                Rows(i).Selected = selected.Contains(CStr(i))
            Next
            Return False
        End Function

        Public Sub RaisePostDataChangedEvent() Implements IPostBackDataHandler.RaisePostDataChangedEvent
        End Sub

        ''' <summary>Arguments: "dbl:row", "sort:column", "page:index".</summary>
        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            Dim parts As String() = eventArgument.Split(":"c)
            Dim n As Integer = CInt(parts(1))
            Select Case parts(0)
                Case "dbl"
                    RaiseEvent DblClick(Me, New ClickEventArgs With {.Row = Rows(n)})
                Case "sort"
                    SortDescending = (SortIndex = n AndAlso Not SortDescending)
                    SortIndex = n
                    RaiseEvent SortColumn(Me, New SortColumnEventArgs With {.ColumnNo = n})
                Case "page"
                    PageIndex = n
                    RaiseEvent PageIndexChanged(Me, New PageEventArgs With {.NewPageIndex = n})
            End Select
        End Sub

        Protected Overrides ReadOnly Property TagKey As HtmlTextWriterTag
            Get
                Return HtmlTextWriterTag.Table
            End Get
        End Property

        Protected Overrides Sub RenderContents(ByVal w As HtmlTextWriter)
            Dim post = Function(arg As String) Page.ClientScript.GetPostBackEventReference(Me, arg)
            w.Write("<tr><th></th>")
            For i As Integer = 0 To Columns.Count - 1
                If Not Columns(i).Hidden Then w.Write("<th><a href=""javascript:" & Web.HttpUtility.HtmlAttributeEncode(post("sort:" & i)) & """>" & Web.HttpUtility.HtmlEncode(If(Columns(i).Caption, Columns(i).Key)) & "</a></th>")
            Next
            w.Write("</tr>")
            Dim first As Integer = If(PageSize > 0, PageIndex * PageSize, 0)
            Dim last As Integer = If(PageSize > 0, Math.Min(Rows.Count, first + PageSize), Rows.Count) - 1
            For r As Integer = first To last
                w.Write("<tr ondblclick=""" & Web.HttpUtility.HtmlAttributeEncode(post("dbl:" & r)) & """><td><input type=""checkbox"" name=""" & UniqueID & "$sel"" value=""" & r & """" & If(Rows(r).Selected, " checked=""checked""", "") & " /></td>")
                For c As Integer = 0 To Columns.Count - 1
                    If Not Columns(c).Hidden Then w.Write("<td>" & Web.HttpUtility.HtmlEncode(Rows(r).Cells(c).Text) & "</td>")
                Next
                w.Write("</tr>")
            Next
            If PageSize > 0 AndAlso Rows.Count > PageSize Then
                w.Write("<tr><td colspan=""" & (Columns.Count + 1) & """>")
                For p As Integer = 0 To (Rows.Count - 1) \ PageSize
                    w.Write("<a href=""javascript:" & Web.HttpUtility.HtmlAttributeEncode(post("page:" & p)) & """>" & (p + 1) & "</a> ")
                Next
                w.Write("</td></tr>")
            End If
        End Sub
    End Class

    Public Class UltraGridBand
        Public Property DataKeyField As String
    End Class

    Public Class UltraGridColumn
        Public Property Key As String
        Public Property Caption As String
        Public Property Hidden As Boolean
    End Class

    Public Class UltraGridRow
        Public Property Selected As Boolean
        Public ReadOnly Property Cells As New List(Of UltraGridCell)
    End Class

    Public Class UltraGridCell
        Public Property Text As String
    End Class

    Public Class UltraGridEventArgs
        Inherits EventArgs
    End Class

    Public Class ClickEventArgs
        Inherits EventArgs
        Public Property Row As UltraGridRow
    End Class

    Public Class PageEventArgs
        Inherits EventArgs
        Public Property NewPageIndex As Integer
    End Class

    Public Class SortColumnEventArgs
        Inherits EventArgs
        Public Property ColumnNo As Integer
    End Class

End Namespace
