' Base for panel components that filter ACT! entity data by a date range, a group and a set of
' users. The date bounds are kept as raw strings. They are filled from defaults on first read and
' turned into dates through Globals.GetDateFromString only when the formatted form is requested.
' Serialize writes these shared settings inside a General element and then lets the subclass
' append its own through InnerSerialize. Deserialize reads them back in the same order and hands
' the reader to InnerDeserialize once it has moved past General, so the two methods must change
' together. The user list falls back to the current ACT! user whenever no stored name resolves to
' a user.
Imports System.Windows.Forms
Imports Act.Framework
Imports Act.Framework.Activities
Imports Act.Framework.Groups
Imports Act.Framework.Users
Imports Act.Shared.Collections

''' <summary>
''' Intended as the base class for components based on ACT! entities.
''' </summary>
''' <remarks>
''' This would be akin to a Statistic Panel implemented as a component.
''' All components based on ACT! entities should utilize the settings and functionality
''' defined here which include:
'''     General filter settings of date, user, and group such as
'''     DateField, DateFrom, DateTo, GroupID, FilterCriteria, Users
''' </remarks>
Public MustInherit Class ACTEntityComponent
    Inherits BaseACTComponent

    ''' <summary>
    ''' Backing store that Deserialize and SetDateField write. DateField itself is read-only and
    ''' comes from each subclass, so these are the only ways shown here to replace the field.
    ''' </summary>
    Protected _DateField As ACTField

    Public MustOverride ReadOnly Property DateField() As ACTField

#Region " Constructors "
#End Region
#Region " Overridables - behavior decisions "

    ''' <summary>
    ''' Reports False, so a component is not allowed unless a subclass overrides this.
    ''' </summary>
    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            Return False
        End Get
    End Property

#End Region
#Region " Default Print implementation "

    ''' <summary>
    ''' Print() function may be fully overridden or 
    ''' may call the base class (this) implementation FIRST so as 
    ''' to retain the default header description.
    ''' Or call base class (this) implementation LAST if you want to print
    ''' this text at the bottom of the schedule.
    ''' </summary>
    Public Overrides Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
        ' Stays empty when there is no date field. An empty centered line is then drawn and the
        ' print position still advances.
        Dim sPrint As String = ""

        'IMPORTANT: you'll most likely want the following!
        If Me.DateField IsNot Nothing Then
            ' Uses the raw, unformatted bounds. For a field whose DisplayName is Name, the
            ' defaults give "Name: From Last 30 Days - To Next 30 Days".
            sPrint = DateField.DisplayName & ": From " & Me.DateFrom(False) & " - To " & Me.DateTo(False)
        End If

        Dim stringFormat As New Drawing.StringFormat()
        stringFormat.Alignment = StringAlignment.Center
        ' The text is centered in a box as wide as the page margins, starting at the shared
        ' PrintPosition and one measured line of text high.
        pa.Graphics.DrawString(sPrint, pa.PrintOptions.TextFont, Brushes.Black, New RectangleF(e.MarginBounds.Left, pa.PrintPosition, e.MarginBounds.Width, pa.Graphics.MeasureString(sPrint, pa.PrintOptions.TextFont).Height), stringFormat)
        ' Advancing the shared PrintPosition by the text height plus 10 lets a subclass that calls
        ' this first continue printing below the header.
        pa.PrintPosition += pa.Graphics.MeasureString(sPrint, pa.PrintOptions.TextFont).Height
        pa.PrintPosition += 10 'spacing

    End Function

#End Region
#Region " Default Serialization handling "

    ''' <summary>
    ''' Writes ACTComponent with a numeric Type attribute. Inside it goes a General element holding
    ''' the DateFrom, DateTo and GroupID attributes, the date field's own XML and a Users list. The
    ''' subclass's content follows after General closes.
    ''' </summary>
    Public Overrides Sub Serialize(ByRef xw As System.Xml.XmlWriter)
        ' --------------------------------------------------------------------
        'Write Definition
        ' --------------------------------------------------------------------
        xw.WriteStartElement("ACTComponent")

        'Default component properties
        xw.WriteAttributeString("Type", CStr(CInt(ComponentType)))
        ' All three attributes are written before any child content, because an XmlWriter cannot
        ' add attributes to General once the date field or Users elements have started.
        xw.WriteStartElement("General")
        ' The unformatted text is saved, so a relative value such as Last 30 Days is kept as text
        ' and resolved again each time it is read formatted.
        xw.WriteAttributeString("DateFrom", DateFrom(False))
        xw.WriteAttributeString("DateTo", DateTo(False))
        xw.WriteAttributeString("GroupID", GroupID)
        If DateField IsNot Nothing Then
            Me.DateField.Serialize(xw)
        End If

        'Serialize User Names
        xw.WriteStartElement("Users")
        ' Writes the result of the UserNames getter, not the stored array. Outside manager edition
        ' that is only the current user. In manager edition it is the display names of the names
        ' that resolve, or the current user if none do.
        For Each sUserName As String In UserNames
            xw.WriteStartElement("User")
            xw.WriteAttributeString("Name", sUserName)
            xw.WriteEndElement()
        Next
        xw.WriteEndElement()

        'Close General
        xw.WriteEndElement()

        ' --------------------------------------------------------------------
        'Inner Serialization
        ' --------------------------------------------------------------------
        InnerSerialize(xw)
        ' Closes ACTComponent only after InnerSerialize, so subclass content sits inside it as a
        ' sibling after General.
        xw.WriteEndElement()
    End Sub

#End Region
#Region " Default DeserializationHandler "

    ''' <summary>
    ''' Reads the activity properties as written by the serializer
    ''' </summary>
    ''' <param name="reader">XmlReader</param>
    ''' <remarks>May be called by inherited components
    ''' - handles base class settings (e.g. DateTo, etc)
    ''' then calls the overridable InnerDeserialization
    ''' function so as to handle component specific settings</remarks>
    Public Overrides Sub Deserialize(ByVal reader As System.Xml.XmlReader)
        Dim sNode As String, UserNames As ArrayList

        ' Does nothing unless the reader is already on the ACTComponent start element; Clone
        ' positions it there before calling.
        If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.LocalName = "ACTComponent" Then
            ' If no General element follows, the reader ends at end of input, the check below
            ' fails and only InnerDeserialize runs.
            reader.ReadToFollowing("General")
            If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.Name = "General" Then
                ' Attributes are read while the reader is still on General. The DateFrom and
                ' DateTo setters ignore Formatted, so the saved text is stored unchanged. A
                ' missing attribute gives Nothing, which the getters treat as empty and replace
                ' with the default.
                Me.DateFrom = reader("DateFrom")
                Me.DateTo = reader("DateTo")
                Me.GroupID = reader("GroupID")
                ' The date field is read back only when the subclass already provides one. The
                ' result goes to the backing field because DateField is read-only.
                If Me.DateField IsNot Nothing Then _DateField = ACTField.Deserialize(reader, Nothing, Me)
                Logging.WriteBeginDeserializationLoopToLog()
                ' Reads node by node until the end tag of General; child elements other than Users
                ' are only logged and passed over.
                Do
                    reader.Read()
                    Logging.WriteReaderToLog(reader)
                    If reader.NodeType = Xml.XmlNodeType.Element Then
                        Logging.WriteBeginElementToLog(reader)
                        sNode = reader.LocalName
                        If sNode = "Users" Then
                            UserNames = New ArrayList
                            ' Collects the Name attribute of each User element until the Users end
                            ' tag.
                            Do
                                reader.Read()
                                If reader.NodeType = Xml.XmlNodeType.Element AndAlso reader.LocalName = "User" Then UserNames.Add(reader("Name"))
                            Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.LocalName = "Users"
                            ' The local UserNames shadows the property, so Me. is needed to reach
                            ' the setter. ToArray with a type gives a String() the setter accepts.
                            Me.UserNames = UserNames.ToArray(GetType(String))
                        End If
                        Logging.WriteEndElementToLog(reader)
                    End If
                Loop Until reader.NodeType = Xml.XmlNodeType.EndElement AndAlso reader.LocalName = "General"
                Logging.WriteEndDeserializationLoopToLog()
                ' Steps past the General end tag so InnerDeserialize starts on the node after it,
                ' where Serialize put the subclass content.
                reader.Read()
                Logging.WriteReaderToLog(reader)
            End If
            ' Runs even when General was not found, so a subclass still gets to read its own
            ' settings.
            InnerDeserialize(reader)
        End If
    End Sub

    ''' <summary>
    ''' Empty here, so a component with no settings of its own writes nothing inside ACTComponent
    ''' beyond General.
    ''' </summary>
    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)

    End Sub

    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)

    End Sub

#End Region
#Region " Date Field Handling "

    Public Overridable ReadOnly Property DateFieldDescriptorName() As String
        Get
            Return Me.DateField.DisplayName
        End Get
    End Property

    ''' <summary>
    ''' Lets code in the same assembly replace the field without going through the read-only
    ''' DateField.
    ''' </summary>
    Friend Sub SetDateField(ByVal Field As ACTField)
        _DateField = Field
    End Sub

    Private _DateTo As String

    ''' <summary>
    ''' Used whenever the stored DateTo is empty; subclasses override it to change the default end
    ''' of the range.
    ''' </summary>
    Protected Overridable ReadOnly Property DefaultDateTo() As String
        Get
            Return "Next 30 Days"
        End Get
    End Property

    ''' <summary>
    ''' The parameterless form reads the formatted value, while its setter simply stores the raw
    ''' text; Deserialize assigns through it.
    ''' </summary>
    Public Overridable Property DateTo() As String
        Get
            Return DateTo(True)
        End Get
        Set(ByVal value As String)
            DateTo(True) = value
        End Set
    End Property
    ''' <summary>
    ''' The getter writes the default into the backing field on the first read of an empty value, so
    ''' later reads and Serialize see the default text. The setter stores the value as given
    ''' whatever Formatted is, and trimming happens only on read.
    ''' </summary>
    Public Overridable Property DateTo(ByVal Formatted As Boolean) As String
        Get
            If _DateTo = "" Then _DateTo = DefaultDateTo
            If Formatted Then
                ' Only here is the text turned into a date string, through GetDateFromString with
                ' a second argument of False. DateFrom passes only one argument.
                Return Globals.GetDateFromString(Trim(_DateTo), False)
            Else
                Return Trim(_DateTo)
            End If
        End Get
        Set(ByVal value As String)
            _DateTo = value
        End Set
    End Property

    Private _DateFrom As String

    Protected Overridable ReadOnly Property DefaultDateFrom() As String
        Get
            Return "Last 30 Days"
        End Get
    End Property

    Public Overridable Property DateFrom() As String
        Get
            Return DateFrom(True)
        End Get
        Set(ByVal value As String)
            DateFrom(True) = value
        End Set
    End Property
    Public Overridable Property DateFrom(ByVal Formatted As Boolean) As String
        Get
            ' Same lazy default as DateTo: an empty value becomes Last 30 Days, or a subclass's
            ' override, on first read.
            If _DateFrom = "" Then _DateFrom = DefaultDateFrom
            If Formatted Then
                Return Globals.GetDateFromString(Trim(_DateFrom))
            Else
                Return Trim(_DateFrom)
            End If
        End Get
        Set(ByVal Value As String)
            _DateFrom = Value
        End Set
    End Property

#End Region
#Region " General Filter Settings "

    Private _GroupID As String
    Public Property GroupID() As String
        Get
            Return _GroupID
        End Get
        Set(ByVal value As String)
            _GroupID = value
        End Set
    End Property

    ''' <summary>
    ''' Parses GroupID as a Guid and looks the group up in ACT!. An empty ID or an ID with no match
    ''' gives Nothing, and a string that is not a valid Guid makes New Guid throw FormatException.
    ''' </summary>
    Public Overridable ReadOnly Property Group() As Groups.Group
        Get
            If GroupID <> "" Then
                Dim grlTheList As Groups.GroupList = ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(GroupID)})
                If grlTheList.Count > 0 Then
                    Return ACTApp.Groups.GetGroupsByID(Nothing, New Guid() {New Guid(GroupID)})(0)
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End Get
    End Property

    ''' <summary>
    ''' General use array of filter criteria - Should be assigned by inherited class and utilized for
    ''' data retrieval.
    ''' </summary>
    ''' <remarks>Retrieves from child class.
    ''' Behavior is undefined when attempting to set this from the base class.</remarks>
    Protected _FilterCriteria As ArrayList
    ''' <summary>
    ''' Copies the subclass-filled list into a typed array, so _FilterCriteria must be assigned
    ''' before this is read.
    ''' </summary>
    Public Overridable ReadOnly Property FilterCriteria() As Act.Framework.IFilterCriteria()
        Get
            Return _FilterCriteria.ToArray(GetType(Act.Framework.IFilterCriteria))
        End Get
    End Property

    Private _UserNames() As String
    Public Property UserNames() As String()
        Get
            Dim aryUserNames As ArrayList = New ArrayList
            ' In manager edition each stored name is looked up, replaced by that user's display
            ' name, and dropped if unknown. If nothing is left, the current user is used. For
            ' example, stored {Ann, Nobody} with Nobody unknown gives only Ann's display name.
            ' Other editions ignore the stored names and return only the current user.
            If IsManagerEdition Then
                If _UserNames Is Nothing = False Then
                    For Each sUserName As String In _UserNames
                        Dim usrUser As User = GetUserByName(sUserName)
                        If usrUser Is Nothing = False Then aryUserNames.Add(usrUser.DisplayName)
                    Next
                End If
                If aryUserNames.Count = 0 Then
                    aryUserNames.Add(ACTApp.CurrentUser.DisplayName)
                End If
                Return aryUserNames.ToArray(GetType(String))
            Else
                aryUserNames.Add(ACTApp.CurrentUser.DisplayName)
                Return aryUserNames.ToArray(GetType(String))
            End If

        End Get
        Set(ByVal value As String())
            _UserNames = value
        End Set
    End Property
    ''' <summary>
    ''' Resolves each name from UserNames again, so the result follows the same edition rules and is
    ''' never empty: if no name resolves, the current user is returned.
    ''' </summary>
    Public ReadOnly Property Users() As Users.User()
        Get
            Dim aryUsers As ArrayList = New ArrayList

            For Each sUserName As String In UserNames
                Dim usrUser As User = GetUserByName(sUserName)
                If usrUser Is Nothing = False Then aryUsers.Add(usrUser)
            Next
            If aryUsers.Count = 0 Then
                aryUsers.Add(ACTApp.CurrentUser)
            End If
            Return aryUsers.ToArray(GetType(User))
        End Get
    End Property

    ''' <summary>
    ''' Compares against the resolved UserNames, so outside manager edition only the current user's
    ''' display name matches.
    ''' </summary>
    Public Function IsUserInList(ByVal DisplayName As String) As Boolean
        For Each UserName As String In UserNames
            If UserName = DisplayName Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' True tells callers this component works with date fields, unlike the base default of False.
    ''' </summary>
    Public Overrides ReadOnly Property UsesDateFields() As Boolean
        Get
            Return True
        End Get
    End Property

#End Region

End Class
