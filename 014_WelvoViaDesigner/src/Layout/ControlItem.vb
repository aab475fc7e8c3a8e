Imports System.Xml
Imports WelvoVia.Designer.MetadataManager
Imports System.Data
Imports System.IO
Imports System.Drawing.Imaging

Namespace Layout
    ''' <summary>
    ''' Designer-side settings for one placed item, which is a field, a relationship, a picture or a
    ''' free-text label. Each setter stores its value and, once a live ACTFieldControl is attached,
    ''' pushes the value into that control. Serialize and Deserialize round-trip the settings
    ''' through a ControlItem XML element.
    ''' </summary>
    Public Class ControlItem

#Region " Class Members "

        Private _Field As Field
        Private _Relationship As Relationship
        Private _LayoutPosition As LayoutPosition
        ''' <summary>
        ''' Stays Nothing until the FieldControl property is assigned, and every setter checks it
        ''' before touching the UI, so settings can be made before any control exists.
        ''' </summary>
        Private _FieldControl As ACTFieldControl
        Private _Screen As Screen
        Private _LabelText As String
        Private _LabelFont As Font
        ''' <summary>
        ''' Zero means unset for both size fields; the getters replace zero with the default
        ''' constant and store it.
        ''' </summary>
        Private _FieldControlWidth As Integer
        Private _FieldControlHeight As Integer
        Private _IsContactLookup As Boolean
        Private _IsCompanyLookup As Boolean
        Private _LabelTextColor As Color = SystemColors.ControlText
        Private _FieldBackColor As Color = SystemColors.Window
        Private _FieldTextColor As Color = SystemColors.ControlText
        ''' <summary>
        ''' Applied to the whole FieldControl's BackColor, whereas _FieldBackColor is applied only
        ''' to its InputControl.
        ''' </summary>
        Private _FieldBackgroundColor As Color = Color.Transparent
        Private _IsPicture As Boolean
        Private _IsLabel As Boolean

#End Region

#Region " Constructors "

        ''' <summary>
        ''' Leaves the item empty apart from the screen, which Deserialize needs for its Table and
        ''' MetadataManager lookups before anything else is filled in.
        ''' </summary>
        Public Sub New(ByVal Screen As Screen)
            _Screen = Screen
        End Sub

        Public Sub New(ByVal Field As Field, ByVal LayoutPosition As LayoutPosition, ByVal Screen As Screen)
            _Field = Field
            _LayoutPosition = LayoutPosition
            ' Gives the position a back-reference to its owning item.
            If Not _LayoutPosition Is Nothing Then _LayoutPosition.ParentControl = Me
            _Screen = Screen
            ' For memo fields the cast result is used directly, so LayoutPosition must be a
            ' non-Nothing TableLayoutPosition. _Field is already set, so the height setter's memo
            ' branch accepts 57 when it is at least the default height.
            If Field.IsMemoField Then
                FieldControlWidth = 300
                FieldControlHeight = 57
                CType(LayoutPosition, TableLayoutPosition).ColumnSpan = 2
            ElseIf Field.IsBooleanField Then
                ' Boolean inputs get a transparent input background.
                FieldBackColor = Color.Transparent
            ElseIf Field.IsLookupField OrElse Field.IsContactField OrElse _
                Field.IsCompanyField OrElse Field.IsGroupField OrElse Field.IsOpportunityField Then
                ' Lookup-style fields (lookup, contact, company, group, opportunity) show blue
                ' text.
                FieldTextColor = Color.Blue
            End If
        End Sub

        Public Sub New(ByVal Relationship As Relationship, ByVal LayoutPosition As LayoutPosition, ByVal Screen As Screen)
            _Relationship = Relationship
            _LayoutPosition = LayoutPosition
            If _LayoutPosition IsNot Nothing Then _LayoutPosition.ParentControl = Me
            _Screen = Screen
            ' _Relationship is set before the height, so FieldControlHeight takes its relationship
            ' branch and keeps 169; without that assignment order the height would be discarded.
            FieldControlWidth = 400
            FieldControlHeight = 169
            FieldBackColor = Color.Transparent
        End Sub

        Public Sub New(ByVal Picture As Image, ByVal LayoutPosition As LayoutPosition, ByVal Screen As Screen)
            ' IsPicture must be set before FieldControlHeight, because the height setter keeps 169
            ' only for pictures or relationships.
            IsPicture = True
            Me.Picture = Picture
            _LayoutPosition = LayoutPosition
            If _LayoutPosition IsNot Nothing Then _LayoutPosition.ParentControl = Me
            _Screen = Screen
            FieldControlWidth = 200
            FieldControlHeight = 169
            FieldBackColor = Color.Transparent
        End Sub
        Public Sub New(ByVal Text As String, ByVal LayoutPosition As LayoutPosition, ByVal Screen As Screen)
            ' _IsLabel is set first so the height setter's label branch applies; the default
            ' height passes its "at least default" check.
            _IsLabel = True
            _LabelText = Text
            _LayoutPosition = LayoutPosition
            If _LayoutPosition IsNot Nothing Then _LayoutPosition.ParentControl = Me
            _Screen = Screen
            FieldControlWidth = 200
            FieldControlHeight = Constants.DEFAULTFIELDCONTROLHEIGHT
            FieldBackColor = Color.Transparent
        End Sub

#End Region

#Region " Class Properties "

        Public Property Field() As Field
            Get
                Return _Field
            End Get
            Set(ByVal Value As Field)
                _Field = Value
            End Set
        End Property

        Public ReadOnly Property Relationship() As Relationship
            Get
                Return _Relationship
            End Get
        End Property

        Public ReadOnly Property LayoutPosition() As LayoutPosition
            Get
                Return _LayoutPosition
            End Get
        End Property

        Public Property LabelText() As String
            Get
                ' An explicit label wins, then Field.DisplayName, then the relationship name, else
                ' "". In VB, comparing to "" is also true for Nothing.
                If _LabelText = "" Then
                    If Not Me.Field Is Nothing Then
                        Return Me.Field.DisplayName
                    ElseIf Not Me.Relationship Is Nothing Then
                        Return Me.Relationship.RelationshipName
                    Else
                        Return ""
                    End If
                Else
                    Return _LabelText
                End If
            End Get
            Set(ByVal Value As String)
                ' Only a real change does work: the live control is updated, and the SubEntityForm
                ' two parents up recalculates label widths for this item's column. This requires a
                ' TableLayoutPosition and that control nesting.
                If _LabelText <> Value Then
                    _LabelText = Value
                    If Not FieldControl Is Nothing Then
                        FieldControl.LabelText = Value

                        ' Update Label Widths
                        CType(FieldControl.Parent.Parent, SubEntityForm).UpdateLabelWidths(CType(Me.LayoutPosition, TableLayoutPosition).Column)
                    End If
                End If
            End Set
        End Property

        Public Property LabelFont() As Font
            Get
                Return _LabelFont
            End Get
            Set(ByVal Value As Font)
                _LabelFont = Value
                If Not FieldControl Is Nothing Then
                    FieldControl.LabelFont = Value
                End If
            End Set
        End Property

        Private _Picture As Image
        Public Property Picture() As Image
            Get
                Return _Picture
            End Get
            Set(ByVal Value As Image)
                _Picture = Value
                If Not FieldControl Is Nothing Then
                    FieldControl.Image = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Value must not be Nothing. Only the stored width and height are applied here; colours,
        ''' font and picture reach the control only when their own setters run after attachment.
        ''' </summary>
        Public Property FieldControl() As ACTFieldControl
            Get
                Return _FieldControl
            End Get
            Set(ByVal Value As ACTFieldControl)
                _FieldControl = Value
                FieldControl.InputControl.Width = FieldControlWidth
                FieldControl.InputControl.Height = FieldControlHeight
            End Set
        End Property

        Public Property FieldControlWidth() As Integer
            Get
                ' The lazy default is written back, so later reads return the same width without
                ' rechecking.
                If _FieldControlWidth = 0 Then _FieldControlWidth = Constants.DEFAULTFIELDCONTROLWIDTH
                Return _FieldControlWidth
            End Get
            Set(ByVal Value As Integer)
                _FieldControlWidth = Value
                If Not FieldControl Is Nothing Then
                    FieldControl.InputControl.Width = Value
                End If
            End Set
        End Property

        Public Property FieldControlHeight() As Integer
            Get
                If _FieldControlHeight = 0 Then _FieldControlHeight = Constants.DEFAULTFIELDCONTROLHEIGHT
                Return _FieldControlHeight
            End Get
            Set(ByVal Value As Integer)
                ' Zero or negative becomes the default. Memo fields and labels accept only heights
                ' at or above the default, so a memo given 20 keeps its previous height.
                ' Relationships and pictures accept any positive height. For any other item the
                ' value is discarded and the getter keeps returning the default.
                If Value <= 0 Then Value = Constants.DEFAULTFIELDCONTROLHEIGHT
                If (Me.Field IsNot Nothing AndAlso Me.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Memo) OrElse Me.IsLabel Then
                    If Value >= Constants.DEFAULTFIELDCONTROLHEIGHT Then
                        _FieldControlHeight = Value
                        If Not FieldControl Is Nothing Then
                            FieldControl.InputControl.Height = Value
                        End If
                    End If
                ElseIf Me.Relationship IsNot Nothing OrElse Me.IsPicture Then
                    _FieldControlHeight = Value
                    If Not FieldControl Is Nothing Then
                        FieldControl.InputControl.Height = Value
                    End If

                End If

            End Set
        End Property

        Public Property LabelTextColor() As Color
            Get
                Return _LabelTextColor
            End Get
            Set(ByVal Value As Color)
                _LabelTextColor = Value
                If Not FieldControl Is Nothing Then
                    FieldControl.LabelTextColor = Value
                End If
            End Set
        End Property

        Public Property FieldBackColor() As Color
            Get
                Return _FieldBackColor
            End Get
            Set(ByVal Value As Color)
                _FieldBackColor = Value
                If Not FieldControl Is Nothing Then
                    ' The colour goes to the input box only, not to the surrounding control.
                    FieldControl.InputControl.BackColor = Value
                End If
            End Set
        End Property

        Public Property FieldTextColor() As Color
            Get
                Return _FieldTextColor
            End Get
            Set(ByVal Value As Color)
                _FieldTextColor = Value
                If Not FieldControl Is Nothing Then
                    FieldControl.InputControl.ForeColor = Value
                End If
            End Set
        End Property

        Public Property FieldBackgroundColor() As Color
            Get
                Return _FieldBackgroundColor
            End Get
            Set(ByVal Value As Color)
                _FieldBackgroundColor = Value
                If Not FieldControl Is Nothing Then
                    ' Sets the container's background; FieldBackColor sets the inner input.
                    FieldControl.BackColor = Value
                End If
            End Set
        End Property

        Public ReadOnly Property Screen() As Screen
            Get
                Return _Screen
            End Get

        End Property

        Public Property IsPicture() As Boolean
            Get
                Return _IsPicture
            End Get
            Set(ByVal value As Boolean)
                _IsPicture = value
            End Set
        End Property

        Public Property IsLabel() As Boolean
            Get
                Return _IsLabel
            End Get
            Set(ByVal value As Boolean)
                _IsLabel = value
            End Set
        End Property

#End Region

#Region " Class Methods "

#Region " Serialize"
        ''' <summary>
        ''' Serializes the object's properties
        ''' </summary>
        ''' <param name="xw">An XMLwriter reference that will be used to store the layout</param>
        ''' <remarks></remarks>
        Public Sub Serialize(ByRef xw As XmlWriter)
            ' Writes attributes first, then an optional Picture child, then the LayoutPosition's
            ' own child element, all inside one ControlItem element.
            xw.WriteStartElement("ControlItem")

            If Not Me.Field Is Nothing Then
                ' Deserialize resolves the field again by looking up this alias in Screen.Table.
                xw.WriteAttributeString("Field", Me.Field.FieldAlias)
            End If

            If Not Me.Relationship Is Nothing Then
                xw.WriteAttributeString("Relationship", Me.Relationship.RelationshipName)
            End If

            ' Sizes go through the getters, so unset values are written as the defaults.
            xw.WriteAttributeString("FieldControlWidth", FieldControlWidth)
            xw.WriteAttributeString("FieldControlHeight", FieldControlHeight)
            ' Colours are stored as ARGB integers and restored with Color.FromArgb.
            xw.WriteAttributeString("LabelTextColor", LabelTextColor.ToArgb)
            xw.WriteAttributeString("FieldBackColor", FieldBackColor.ToArgb)
            xw.WriteAttributeString("FieldTextColor", FieldTextColor.ToArgb)
            xw.WriteAttributeString("FieldBackgroundColor", FieldBackgroundColor.ToArgb)
            ' The resolved label is written, so after a round trip a label that came from the
            ' field or relationship name becomes explicit text.
            xw.WriteAttributeString("LabelText", Me.LabelText)
            xw.WriteAttributeString("LabelFont", Globals.SerializeObject(LabelFont))
            ' Booleans convert to "True"/"False", which Boolean.TryParse in Deserialize accepts.
            xw.WriteAttributeString("IsPicture", IsPicture)
            xw.WriteAttributeString("IsLabel", IsLabel)
            ' Related-entity fields also record their relationship name, so Deserialize can
            ' resolve the field through that relationship.
            If Me.Field IsNot Nothing AndAlso Me.Field.IsRelatedEntityField Then
                xw.WriteAttributeString("RelatedFieldRelationship", CType(Me.Field.FieldDescriptor, RelatedEntityFieldDescriptor).Relationship.RelationshipName)
            End If

            If Not Me.Picture Is Nothing Then
                Dim mstream As New System.IO.MemoryStream
                Dim format As System.Drawing.Imaging.ImageFormat
                ' Tries the image's own format first. On failure it logs, clears any partial bytes
                ' and retries as PNG. If that also fails the stream stays empty and an empty
                ' Picture element is written.
                Try
                    format = Me.Picture.RawFormat
                    Me.Picture.Save(mstream, format)
                Catch ex As Exception
                    Log.WriteToLog("Unable to save picture (.NET)", ex, Log.DiagnosticLevel.ErrorLog)
                    mstream.SetLength(0)
                    Try
                        Me.Picture.Save(mstream, ImageFormat.Png)
                    Catch
                        mstream.SetLength(0)
                    End Try
                End Try

                Try
                    xw.WriteStartElement("Picture")
                    ' GetBuffer can be larger than the data, so only Length bytes are encoded.
                    xw.WriteBase64(mstream.GetBuffer, 0, CInt(mstream.Length))
                    xw.WriteEndElement()
                Catch ex As Exception
                    Log.WriteToLog("Unable to save picture. Write to File.", ex, Log.DiagnosticLevel.ErrorLog)
                End Try
            End If

            If Not Me.LayoutPosition Is Nothing Then
                Me.LayoutPosition.Serialize(xw)
            End If
            xw.WriteEndElement()

        End Sub

#End Region

#Region " Deserialize"
        ''' <summary>
        ''' Turns serialized XML back into a ControlItem object.
        ''' </summary>
        ''' <param name="reader">An XMLReader reference than contains the layout information</param>
        ''' <remarks></remarks>
        Public Sub Deserialize(ByRef reader As XmlReader)
            ' The reader must sit on the ControlItem start element. Attributes are read first,
            ' then child nodes are walked until the matching end element.
            If reader.LocalName = "ControlItem" Then
                Dim Relationship As String = reader("RelatedFieldRelationship")
                If reader("Field") <> "" Then
                    ' Plain fields are looked up by alias. Related fields are looked up by display
                    ' name within their relationship, after converting the stored name.
                    If String.IsNullOrEmpty(Relationship) Then
                        _Field = Me.Screen.Table.GetField(reader("Field"))
                    Else
                        Dim rel As Relationship = Me.Screen.MetadataManager.GetRelationship(Relationship)
                        Dim sName As String = Me.ConvertFieldNameToDisplayName(rel, reader("Field"))
                        _Field = Me.Screen.Table.GetField(sName, rel)
                    End If
                End If
                If reader("Relationship") <> "" Then
                    _Relationship = Me.Screen.MetadataManager.GetRelationship(reader("Relationship"))
                End If
                ' On a missing or unparsable attribute the flag is forced to False.
                If Not Boolean.TryParse(reader("IsPicture"), IsPicture) Then
                    IsPicture = False
                End If
                If Not Boolean.TryParse(reader("IsLabel"), IsLabel) Then
                    IsLabel = False
                End If
                ' The label goes through the setter, so an attached control would be updated and
                ' relaid out too.
                LabelText = reader("LabelText")

                Dim sLabelFont As String = reader("LabelFont")
                If Not String.IsNullOrEmpty(sLabelFont) Then
                    ' A font that fails to deserialize is ignored, leaving LabelFont as it was
                    ' (Nothing on a fresh item).
                    Try
                        LabelFont = Globals.DeserializeObject(sLabelFont)
                    Catch ex As Exception

                    End Try

                End If
                ' These run after the field, relationship, picture and label flags are restored,
                ' because the height setter chooses its branch from them. Moving these lines
                ' earlier would drop the stored height.
                FieldControlWidth = reader("FieldControlWidth")
                FieldControlHeight = reader("FieldControlHeight")
                ' Non-numeric or missing colour attributes leave the field-initializer defaults in
                ' place.
                If IsNumeric(reader("LabelTextColor")) Then
                    LabelTextColor = Color.FromArgb(reader("LabelTextColor"))
                End If
                If IsNumeric(reader("FieldBackColor")) Then
                    FieldBackColor = Color.FromArgb(reader("FieldBackColor"))
                End If
                If IsNumeric(reader("FieldTextColor")) Then
                    FieldTextColor = Color.FromArgb(reader("FieldTextColor"))
                End If
                If IsNumeric(reader("FieldBackgroundColor")) Then
                    FieldBackgroundColor = Color.FromArgb(reader("FieldBackgroundColor"))
                End If

                ' ReadElementString leaves the reader already on the node after Picture. The flag
                ' therefore suppresses the next Read, except over whitespace, so a following
                ' TableLayoutPosition element is not skipped.
                Dim FilledInPicture As Boolean = False
                Do
                    If FilledInPicture = False OrElse reader.NodeType = XmlNodeType.Whitespace Then
                        reader.Read()
                    End If
                    If reader.NodeType = XmlNodeType.Element Then
                        Select Case reader.LocalName
                            Case "TableLayoutPosition"
                                FilledInPicture = False
                                ' A new TableLayoutPosition is created and linked to this item
                                ' before it reads its own child XML.
                                _LayoutPosition = New TableLayoutPosition()
                                Me.LayoutPosition.ParentControl = Me
                                Me.LayoutPosition.Deserialize(reader)
                            Case "Picture"
                                FilledInPicture = True
                                Try
                                    Dim sPicString As String = reader.ReadElementString("Picture")
                                    Dim blobBack() As Byte = Convert.FromBase64String(sPicString)
                                    ' A decode failure is logged and the picture stays unset; the
                                    ' loop still continues to the closing element.
                                    Picture = Image.FromStream(New MemoryStream(blobBack))
                                Catch ex As Exception
                                    Log.WriteToLog("Unable to load picture.", ex, Log.DiagnosticLevel.ErrorLog)
                                End Try
                        End Select
                    End If
                Loop Until reader.NodeType = XmlNodeType.EndElement AndAlso reader.LocalName = "ControlItem"
            End If
        End Sub
#End Region

        ''' <summary>
        ''' Strips everything up to the first dot, so "A.B.C" becomes "B.C". It then returns the
        ''' DisplayName of the matching descriptor in the relationship's ParentTable, or the
        ''' stripped name if none matches.
        ''' </summary>
        Private Function ConvertFieldNameToDisplayName(ByVal Relationship As Relationship, ByVal Name As String) As String
            If Name.Contains(".") Then
                Name = Name.Substring(Name.IndexOf(".") + 1)
            End If
            For Each oFieldDesc As Field In Relationship.ParentTable.FieldDescriptors
                If oFieldDesc.Name = Name Then
                    Return oFieldDesc.DisplayName
                End If
            Next
            'we didn't find it, return the submitted name
            Return Name
        End Function

#End Region

    End Class
End Namespace
