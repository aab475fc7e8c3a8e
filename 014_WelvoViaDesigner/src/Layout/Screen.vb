' Holds the design of one screen bound to a custom table: its name, colours, grid size, tab order
' and list of control items, raising events as items are added or removed. The EntityForm property
' builds a SubEntityForm preview from these settings. Serialize writes a Screen element with its
' attributes, then each control item, then each script the script manager holds for this screen.
' Deserialize reads the same shape back, resolving the table through the metadata manager first
' and registering each script it reads with the script manager.
Namespace Layout
Public Class Screen

#Region " Private Class Variables"
    Private _MetadataManager As MetaDataManager
    Private _Name As String
    Private _Table As CustomTable
    Private _Controls As List(Of ControlItem)
    Private _EntityForm As SubEntityForm
    ''' <summary>
    ''' An empty size (0 by 0) means no size has been chosen, so EntityForm leaves the form at its
    ''' own size.
    ''' </summary>
    Private _ScreenSize As Size
    Private _TableBackColor As Color = SystemColors.Control
    Private _HeaderBackColor As Color = Color.WhiteSmoke
    Private _FooterBackColor As Color = Color.White
    ''' <summary>
    ''' Zero here means unset; the NumRows and NumCols getters replace it with 10 and 6.
    ''' </summary>
    Private _NumRows As Integer
    Private _NumCols As Integer
    Enum TabOrderType
        Horizontal
        Vertical
    End Enum
    Private _TabOrder As TabOrderType
#End Region

#Region " Events"
    Public Event ControlAdded(ByVal sender As Object, ByVal e As ControlAddedEventArgs)
    Public Event ControlRemoved(ByVal sender As Object, ByVal e As ControlRemovedEventArgs)
#End Region

#Region " Constructor"
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        _MetadataManager = MetadataManager
    End Sub
#End Region

#Region " Properties"
    Public ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property
    Public Property Name() As String
        Get
            Return _Name
        End Get
        Set(ByVal Value As String)
            _Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns an empty string when no table is set, whereas TableName needs Table to be non-null.
    ''' </summary>
    ReadOnly Property TableDisplayName() As String
        Get
            If Not Me.Table Is Nothing Then
                Return Me.Table.DisplayName
            Else
                Return ""
            End If
        End Get
    End Property
    Public Property Table() As CustomTable
        Get
            Return _Table
        End Get
        Set(ByVal Value As CustomTable)
            _Table = Value
            ' Reading EntityForm builds a fresh form from the current settings, and that form then
            ' receives the new table.
            Me.EntityForm.CustomTable = Value
        End Set
    End Property
    ReadOnly Property TableName() As String
        Get
            Return Me.Table.Name
        End Get
    End Property
    Public Property TableBackColor() As Color
        Get
            Return _TableBackColor
        End Get
        Set(ByVal Value As Color)
            _TableBackColor = Value
        End Set
    End Property
    Public Property HeaderBackColor() As Color
        Get
            Return _HeaderBackColor
        End Get
        Set(ByVal Value As Color)
            _HeaderBackColor = Value
        End Set
    End Property
    Public Property FooterBackColor() As Color
        Get
            Return _FooterBackColor
        End Get
        Set(ByVal Value As Color)
            _FooterBackColor = Value
        End Set
    End Property
    Public Property NumRows() As Integer
        Get
            ' An Integer compared with Nothing is compared with 0, so both an unset value and an
            ' explicit 0 read back as 10. For example, after NumRows = 0 the getter returns 10 and
            ' stores it.
            If _NumRows = Nothing Then _NumRows = 10
            Return _NumRows
        End Get
        Set(ByVal Value As Integer)
            _NumRows = Value
        End Set
    End Property
    Public Property NumCols() As Integer
        Get
            ' Same rule as NumRows: 0 reads back as the default of 6 columns.
            If _NumCols = Nothing Then _NumCols = 6
            Return _NumCols
        End Get
        Set(ByVal Value As Integer)
            _NumCols = Value
        End Set
    End Property
    Property TabOrder() As TabOrderType
        Get
            Return _TabOrder
        End Get
        Set(ByVal Value As TabOrderType)
            _TabOrder = Value
        End Set
    End Property
    ''' <summary>
    ''' Created on first read, so callers never see Nothing.
    ''' </summary>
    ReadOnly Property Controls() As List(Of ControlItem)
        Get
            If _Controls Is Nothing Then
                _Controls = New List(Of ControlItem)
            End If
            Return _Controls
        End Get
    End Property
    ReadOnly Property EntityForm() As SubEntityForm
        Get
            ' Each read replaces _EntityForm with a new instance, so settings changed later only
            ' reach forms built after the change.
            _EntityForm = New SubEntityForm(Me.MetadataManager, Me.Table, Me)
            _EntityForm.Title = Me.Name
            _EntityForm.TableBackColor = Me.TableBackColor
            _EntityForm.TitleColor = Me.HeaderBackColor
            _EntityForm.FooterColor = Me.FooterBackColor
            ' Width and Height are each compared with 0, so the size is applied only when both are
            ' non-zero. For example, 800 by 0 keeps the form's own size.
            If Me.ScreenSize.Width <> Nothing And Me.ScreenSize.Height <> Nothing Then
                _EntityForm.Size = Me.ScreenSize
            End If
            Return _EntityForm
        End Get
    End Property
    Property ScreenSize() As Size
        Get
            Return _ScreenSize
        End Get
        Set(ByVal Value As Size)
            _ScreenSize = Value
        End Set
    End Property
#End Region

#Region " Public Methods"
    Public Sub AddControl(ByVal C As ControlItem)
        ' The item is in the list before the event fires, so handlers already see it in Controls.
        Me.Controls.Add(C)
        RaiseEvent ControlAdded(Me, New ControlAddedEventArgs(C))
    End Sub

    Public Sub RemoveControl(ByVal C As ControlItem)
        Me.Controls.Remove(C)
        RaiseEvent ControlRemoved(Me, New ControlRemovedEventArgs(C))
    End Sub

    ''' <summary>
    ''' Matches on field name only and skips items with no Field. A null Field argument fails as
    ''' soon as an item with a field is reached.
    ''' </summary>
    Public Function ContainsField(ByVal Field As Field) As Boolean
        For Each C As ControlItem In Me.Controls
            If Not C.Field Is Nothing Then
                If C.Field.Name = Field.Name Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Matches on RelationshipName and skips items that hold no relationship.
    ''' </summary>
    Public Function ContainsGrid(ByVal Relationship As Relationship) As Boolean
        For Each C As ControlItem In Me.Controls
            If Not C.Relationship Is Nothing Then
                If C.Relationship.RelationshipName = Relationship.RelationshipName Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function
#End Region

#Region " Persistence"
    ''' <summary>
    ''' Numbers are written as text. Colours are written as ARGB integers and TabOrder as its enum
    ''' number, which is the form Deserialize checks with IsNumeric. Table must be set, since its
    ''' name is read here.
    ''' </summary>
    Public Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        xw.WriteStartElement("Screen")
        xw.WriteAttributeString("Name", Me.Name)
        xw.WriteAttributeString("Table", Me.Table.Name)
        xw.WriteAttributeString("Width", Me.ScreenSize.Width)
        xw.WriteAttributeString("Height", Me.ScreenSize.Height)
        xw.WriteAttributeString("HeaderBackColor", Me.HeaderBackColor.ToArgb)
        xw.WriteAttributeString("FooterBackColor", Me.FooterBackColor.ToArgb)
        xw.WriteAttributeString("TableBackColor", Me.TableBackColor.ToArgb)
        xw.WriteAttributeString("NumRows", Me.NumRows)
        xw.WriteAttributeString("NumCols", Me.NumCols)
        xw.WriteAttributeString("TabOrder", Me.TabOrder)
        For Each C As ControlItem In Me.Controls
            C.Serialize(xw)
        Next
        ' Scripts are kept by the script manager rather than on the screen, so they are fetched
        ' per screen and nested inside this element.
        For Each S As Scripting.Script In Me.MetadataManager.ScriptManager.Scripts(Me)
            S.Serialize(xw)
        Next
        xw.WriteEndElement()
    End Sub

    Public Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        Deserialize(reader, "")
    End Sub

    ''' <summary>
    ''' A non-empty NewTableName overrides the table named in the XML, so a saved screen can be
    ''' loaded against a different table.
    ''' </summary>
    Public Sub Deserialize(ByRef reader As System.Xml.XmlReader, ByVal NewTableName As String)
        If reader.LocalName = "Screen" Then
            Me.Name = reader("Name")
            Dim TableName As String = NewTableName
            If TableName = "" Then
                TableName = reader("Table")
            End If
            Me.Table = Me.MetadataManager.CTM.CustomTable(TableName)
            ' If the table cannot be resolved, only Name has been set, and the attributes and
            ' child elements are not read.
            If Not Me.Table Is Nothing Then
                If IsNumeric(reader("Width")) And IsNumeric(reader("Height")) Then
                    ' The field is written directly because Size is a structure and the ScreenSize
                    ' property returns a copy.
                    Me._ScreenSize.Width = reader("Width")
                    Me._ScreenSize.Height = reader("Height")
                End If
                ' The IsNumeric checks keep the defaults whenever an attribute is missing or not a
                ' number.
                If IsNumeric(reader("HeaderBackColor")) Then Me.HeaderBackColor = Drawing.Color.FromArgb(reader("HeaderBackColor"))
                If IsNumeric(reader("FooterBackColor")) Then Me.FooterBackColor = Drawing.Color.FromArgb(reader("FooterBackColor"))
                If IsNumeric(reader("TableBackColor")) Then Me.TableBackColor = Drawing.Color.FromArgb(reader("TableBackColor"))
                If IsNumeric(reader("NumRows")) Then Me.NumRows = reader("NumRows")
                If IsNumeric(reader("NumCols")) Then Me.NumCols = reader("NumCols")
                If IsNumeric(reader("TabOrder")) Then Me.TabOrder = reader("TabOrder")
                ' An empty Screen element has no children, and reading on would move past it.
                If Not reader.IsEmptyElement Then
                    Do
                        reader.Read()
                        If reader.NodeType = Xml.XmlNodeType.Element Then
                            Select Case reader.LocalName
                                Case "ControlItem"
                                    Dim C As New ControlItem(Me)
                                    ' The item is added before its contents are read, so
                                    ' ControlAdded handlers see an item that has not yet been
                                    ' filled in.
                                    Me.AddControl(C)
                                    C.Deserialize(reader)
                                Case "Script"
                                    Dim S As New Scripting.Script(_MetadataManager)
                                    ' The owning screen is set before deserializing, and the
                                    ' script is registered only after it is fully read.
                                    S.Screen = Me
                                    S.Deserialize(reader)
                                    Me.MetadataManager.ScriptManager.AddScript(S)
                            End Select
                        End If
                    Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.LocalName = "Screen" OrElse reader.IsEmptyElement AndAlso reader.LocalName = "Screen"
                End If
            End If
        End If
    End Sub
#End Region

End Class


Public Class ControlAddedEventArgs : Inherits EventArgs
    Public Control As ControlItem
    Public Sub New(ByVal Control As ControlItem)
        Me.Control = Control
    End Sub
End Class


Public Class ControlRemovedEventArgs : Inherits EventArgs
    Public Control As ControlItem
    Public Sub New(ByVal Control As ControlItem)
        Me.Control = Control
    End Sub
End Class
End Namespace
