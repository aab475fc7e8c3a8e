' Stand-in for the grid's DisplayLayout (Infragistics.Win.UltraWinGrid.UltraGridLayout): the bands,
' the view style and the Override settings. Appearances are plain holders; the grid draws a few.

Namespace Infragistics.Win.UltraWinGrid

    Public Class UltraGridLayout
        Private ReadOnly _grid As UltraGridBase
        Private _viewStyle As ViewStyle
        Private _viewStyleBand As ViewStyleBand

        Friend Sub New(ByVal grid As UltraGridBase)
            _grid = grid
            Bands = New BandsCollection(Me)
            BandsSerializer = New BandsSerializer(Me)
        End Sub

        Friend ReadOnly Property Grid As UltraGridBase
            Get
                Return _grid
            End Get
        End Property

        Public ReadOnly Property Bands As BandsCollection
        Public ReadOnly Property BandsSerializer As BandsSerializer
        Public ReadOnly Property Override As New UltraGridOverride
        Public ReadOnly Property GroupByBox As New GroupByBox
        Public Property Appearance As New Appearance
        Public Property BorderStyle As UIElementBorderStyle
        Public Property CaptionVisible As DefaultableBoolean
        Public Property LoadStyle As LoadStyle
        Public Property MaxColScrollRegions As Integer
        Public Property MaxRowScrollRegions As Integer
        Public Property ScrollBounds As ScrollBounds
        Public Property ScrollStyle As ScrollStyle

        ''' <summary>SingleBand shows only the rows of the first band; MultiBand also the child rows.</summary>
        Public Property ViewStyle As ViewStyle
            Get
                Return _viewStyle
            End Get
            Set(ByVal value As ViewStyle)
                _viewStyle = value
                _grid.InvalidateRows()
            End Set
        End Property

        ''' <summary>Grouping by the group-by columns applies only in OutlookGroupBy.</summary>
        Public Property ViewStyleBand As ViewStyleBand
            Get
                Return _viewStyleBand
            End Get
            Set(ByVal value As ViewStyleBand)
                _viewStyleBand = value
                _grid.InvalidateRows()
            End Set
        End Property

        Public ReadOnly Property Rows As RowsCollection
            Get
                Return _grid.Rows
            End Get
        End Property
    End Class

    Public Class UltraGridOverride
        Public Property ActiveCellAppearance As New Appearance
        Public Property ActiveRowAppearance As New Appearance
        Public Property CardAreaAppearance As New Appearance
        Public Property CellAppearance As New Appearance
        Public Property GroupByRowAppearance As New Appearance
        Public Property HeaderAppearance As New Appearance
        Public Property HotTrackCellAppearance As New Appearance
        Public Property HotTrackRowAppearance As New Appearance
        Public Property RowAppearance As New Appearance
        Public Property SummaryFooterCaptionAppearance As New Appearance
        Public Property SummaryValueAppearance As New Appearance
        Public Property TemplateAddRowAppearance As New Appearance
        Public Property AllowAddNew As AllowAddNew
        Public Property AllowColMoving As AllowColMoving
        Public Property AllowColSizing As AllowColSizing
        Public Property AllowColSwapping As AllowColSwapping
        Public Property AllowDelete As DefaultableBoolean
        Public Property AllowGroupBy As DefaultableBoolean
        Public Property AllowRowFiltering As DefaultableBoolean
        Public Property AllowRowSummaries As AllowRowSummaries
        Public Property AllowUpdate As DefaultableBoolean
        Public Property BorderStyleCell As UIElementBorderStyle
        Public Property BorderStyleRow As UIElementBorderStyle
        Public Property CellClickAction As CellClickAction
        Public Property CellPadding As Integer
        Public Property ColumnAutoSizeMode As ColumnAutoSizeMode
        Public Property HeaderClickAction As HeaderClickAction
        Public Property HeaderStyle As HeaderStyle
        Public Property RowSelectors As DefaultableBoolean
        Public Property RowSizing As RowSizing
        Public Property RowSizingAutoMaxLines As Integer
        Public Property SelectTypeCell As SelectType
        Public Property SelectTypeCol As SelectType
        Public Property SelectTypeRow As SelectType
        Public Property SummaryDisplayArea As SummaryDisplayAreas
        Public Property WrapHeaderText As DefaultableBoolean
    End Class

    Public Class GroupByBox
        Public Property Appearance As New Appearance
        Public Property BandLabelAppearance As New Appearance
        Public Property PromptAppearance As New Appearance
        Public Property BorderStyle As UIElementBorderStyle
    End Class

    ''' <summary>
    ''' The bands of the layout. Band 0 always exists; a designer band with no parent takes its
    ''' place, and child bands follow.
    ''' </summary>
    Public Class BandsCollection
        Implements IEnumerable(Of UltraGridBand)

        Private ReadOnly _layout As UltraGridLayout
        Private ReadOnly _bands As New List(Of UltraGridBand)

        Friend Sub New(ByVal layout As UltraGridLayout)
            _layout = layout
            Add(New UltraGridBand("", -1))
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As UltraGridBand
            Get
                Return _bands(index)
            End Get
        End Property

        ''' <summary>
        ''' This returns Nothing for a key that no band has, whereas the library's collection throws
        ''' for an unknown key, so code that relies on that exception behaves differently here.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal key As String) As UltraGridBand
            Get
                Return _bands.Find(Function(b) String.Equals(b.Key, key, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _bands.Count
            End Get
        End Property

        Friend Sub Add(ByVal band As UltraGridBand)
            band.Layout = _layout
            If band.ParentIndex < 0 AndAlso _bands.Count > 0 Then
                _bands(0) = band
            Else
                _bands.Add(band)
            End If
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of UltraGridBand) Implements IEnumerable(Of UltraGridBand).GetEnumerator
            Return _bands.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>Where the designer puts the bands it laid out.</summary>
    Public Class BandsSerializer
        Private ReadOnly _layout As UltraGridLayout

        Friend Sub New(ByVal layout As UltraGridLayout)
            _layout = layout
        End Sub

        Public Sub Add(ByVal band As UltraGridBand)
            _layout.Bands.Add(band)
        End Sub
    End Class

End Namespace
