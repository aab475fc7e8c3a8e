' Holds one designer script and reads and writes it as a single Script XML element. A script is
' either tied to a layout screen or stands alone with its own name and trigger event. Whether
' Screen is set decides two things: where Name comes from, and which default template fills an
' empty SourceCode. ScriptManager creates these objects, calls Deserialize on each child of its
' Scripts element, and uses Name and Screen to generate and find the compiled classes.
Imports WelvoVia.Designer
Imports ACT2WelvoVia.UI
Imports System.Layout
Imports System.Xml
Imports System.Globalization

Namespace Global.DRARAVAN
Public Class Script
    Private _Screen As DRARAVAN.Layout.Screen
    Private _LastEditUser As String
    Private _LastEditDate As DateTime
    Private _SourceCode As String
    ''' <summary>
    ''' Stays 0 after Deserialize when the Version attribute is missing or not a whole number,
    ''' because Long.TryParse writes 0 back through the property on failure.
    ''' </summary>
    Private _Version As Int64 = 0
    Private _TriggerEvent As ScriptManager.Events
    Private _Name As String

    ''' <summary>
    ''' The _Name string can only be set if the _Screen is not set.
    ''' Why?  Because a Subentity Script's name is hard-coded from Screen.Name.
    ''' And a Global/Generated Script's name is stored in the xml.
    ''' </summary>
    Public Property Screen() As DRARAVAN.Layout.Screen
        Get
            Return _Screen
        End Get
        Set(ByVal value As DRARAVAN.Layout.Screen)
            _Screen = value
        End Set
    End Property

    Public Property Name() As String
        Get
            If Screen Is Nothing Then
                Return _Name
            Else
                ' Once a screen is attached, the stored _Name is ignored, so setting Name has no
                ' visible effect until Screen is cleared again.
                Return Screen.Name
            End If
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public Property TriggerEvent() As DRARAVAN.ScriptManager.Events
        Get
            Return _TriggerEvent
        End Get
        Set(ByVal value As DRARAVAN.ScriptManager.Events)
            _TriggerEvent = value
        End Set
    End Property

    Public Property LastEditUser() As String
        Get
            Return _LastEditUser
        End Get
        Set(ByVal value As String)
            _LastEditUser = value
        End Set
    End Property

    Public Property LastEditDate() As Date
        Get
            Return _LastEditDate
        End Get
        Set(ByVal value As Date)
            _LastEditDate = value
        End Set
    End Property

    Public Property Version() As Int64
        Get
            Return _Version
        End Get
        Set(ByVal value As Int64)
            _Version = value
        End Set
    End Property

    Public Property SourceCode() As String
        Get
            ' True for both Nothing and an empty string, because VB string comparison treats them
            ' alike. The chosen template is then cached in the field, so later reads return it
            ' directly.
            If _SourceCode = "" Then
                If Screen Is Nothing Then
                    _SourceCode = My.Resources.DefaultACTScript
                Else
                    _SourceCode = My.Resources.DefaultScript
                End If
            End If
            Return _SourceCode
        End Get
        Set(ByVal value As String)
            _SourceCode = value
        End Set
    End Property


    Public Sub Serialize(ByVal xw As XmlWriter)
        xw.WriteStartElement("Script")
        xw.WriteAttributeString("Version", Version)
        ' Tabs are stored as the text &#x9; because XML attribute normalization turns raw tabs
        ' into spaces. Deserialize turns that text back into tabs.
        xw.WriteAttributeString("SourceCode", Me.SourceCode.Replace(vbTab, "&#x9;"))
        xw.WriteAttributeString("LastEditUser", Me.LastEditUser)
        ' Written in the invariant round-trip format. Deserialize also reads the older
        ' current-culture long formats.
        xw.WriteAttributeString("LastEditDate", Me.LastEditDate.ToString("o", CultureInfo.InvariantCulture))
        xw.WriteAttributeString("Name", Me.Name)
        ' Version and TriggerEvent go through VB's implicit conversion to text, so the enum is
        ' written as its numeric value, which the implicit conversion in Deserialize reads back.
        xw.WriteAttributeString("TriggerEvent", Me.TriggerEvent)
        xw.WriteEndElement()
    End Sub

    Public Sub Deserialize(ByRef reader As XmlReader)
        ' Any other node leaves every property unchanged. Attributes are read by name without
        ' moving the reader, so the caller controls positioning.
        If reader.LocalName = "Script" Then
            Long.TryParse(reader("Version"), Version)
            SourceCode = reader("SourceCode").Replace("&#x9;", vbTab)
            Dim parsedDate As Date
            If Date.TryParseExact(reader("LastEditDate"), "o", CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, parsedDate) Then
                LastEditDate = parsedDate
            Else
                ' Fallback for values not in round-trip form. If this parse also fails,
                ' LastEditDate becomes Date.MinValue, because TryParse writes its default back
                ' through the property.
                Date.TryParse(reader("LastEditDate"), LastEditDate)
            End If
            LastEditUser = reader("LastEditUser")
            Name = reader("Name")
            TriggerEvent = reader("TriggerEvent")
        End If
    End Sub
End Class
End Namespace
