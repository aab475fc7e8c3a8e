' Script holds one user script bound to a Screen, a Field or the ACT trigger, with its source
' text, edit details and trigger event. SourceCode fills itself from a resource template when
' empty, naming the method after the sanitized Name. Serialize and Deserialize store everything as
' attributes of one Script XML element. Deserialize must set SourceCode and TriggerEvent before
' ChangeVersion, because the migration steps rewrite the source by plain text replacement, and
' ToV4 rebuilds it as a class whose name and base class come from Name and TriggerEvent.
Imports System.Xml
Imports System.Globalization
Imports WelvoVia.Designer.Layout
Namespace Scripting
Public Class Script

    Private _Screen As Screen
    Private _LastEditUser As String
    Private _LastEditDate As DateTime
    Private _Field As Field
    Private _SourceCode As String
    Private _Version As Long = 0
    Private _TriggerEvent As ScriptManager.Events
    Private _Name As String
    ''' <summary>
    ''' The target template version: Serialize writes it, and Deserialize migrates any older stored
    ''' script up to it. It has no setter.
    ''' </summary>
    Private _TemplateVersion As Integer = 4

    ''' <summary>
    ''' These exact signature lines are matched by ToV2 and FromV2 through plain Replace, so a line
    ''' that differs in spacing, casing or ByVal is left unchanged.
    ''' </summary>
    Private Const v0OnLoad As String = "Public Sub OnLoad(e as ScriptOnLoadEventArgs) Implements IScript.OnLoad"
    Private Const v0OnBeforeClose As String = "Public Sub OnBeforeClose(e as ScriptOnBeforeCloseEventArgs) Implements IScript.OnBeforeClose"
    Private Const v0OnFieldChange As String = "Public Sub OnFieldChange(e as ScriptOnFieldChangeEventArgs) Implements IScript.OnFieldChange"

    Private Const v2OnLoad As String = "Public Overrides Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)"
    Private Const v2OnBeforeClose As String = "Public Overrides Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs)"
    Private Const v2OnFieldChange As String = "Public Overrides Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs)"

    ''' <summary>
    ''' Setting a non-Nothing field also points that field's Script back at this object, while
    ''' assigning Nothing clears only this side.
    ''' </summary>
    Public Property Field() As Field
        Get
            Return _Field
        End Get
        Set(ByVal value As Field)
            _Field = value
            If Not Me.Field Is Nothing Then
                Me.Field.Script = Me
            End If
        End Set
    End Property

    Public Property Screen() As Screen
        Get
            Return _Screen
        End Get
        Set(ByVal value As Screen)
            _Screen = value
        End Set
    End Property

    ''' <summary>
    ''' Screen wins, then Field, and the stored value is used only when neither is set, so the
    ''' setter has no visible effect on bound scripts. Example: entity Contact with field Home
    ''' Phone/Fax gives Contact__field__Home_PhoneSlashFax, and the entity part is not sanitized.
    ''' </summary>
    Public Property Name() As String
        Get
            If Screen IsNot Nothing Then
                Return Screen.Name.Replace(" ", "_").Replace("-", "_")
            ElseIf Field IsNot Nothing Then
                Return Field.Entity.DisplayName & "__field__" & Field.DisplayName.Replace(" ", "_").Replace("-", "_").Replace("/", "Slash")
            End If
            Return _Name
        End Get
        Set(ByVal value As String)
            _Name = value
        End Set
    End Property

    Public ReadOnly Property TemplateVersion() As Integer
        Get
            Return _TemplateVersion
        End Get
    End Property

    Public Property TriggerEvent() As ScriptManager.Events
        Get
            Return _TriggerEvent
        End Get
        Set(ByVal value As ScriptManager.Events)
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
    Public Property LastEditDate() As DateTime
        Get
            Return _LastEditDate
        End Get
        Set(ByVal value As DateTime)
            _LastEditDate = value
        End Set
    End Property
    Public Property Version() As Long
        Get
            Return _Version
        End Get
        Set(ByVal value As Long)
            _Version = value
        End Set
    End Property
    Public Property SourceCode() As String
        Get
            ' Empty and Nothing both count as unset, so assigning an empty string makes the next
            ' read rebuild the default. Screen beats Field, which beats the ACT trigger; if none
            ' applies, the value stays empty and is rechecked on every read.
            If _SourceCode = "" Then
                If Not Screen Is Nothing Then
                    _SourceCode = My.Resources.DefaultScript
                    _SourceCode = _SourceCode.Replace("{0}", GetMethodName(Name))
                ElseIf Not Field Is Nothing Then
                    _SourceCode = My.Resources.DefaultFieldExitScript
                    _SourceCode = _SourceCode.Replace("{0}", GetMethodName(Name))
                ElseIf TriggerEvent = ScriptManager.Events.ACT Then
                    _SourceCode = My.Resources.DefaultACTScript
                    _SourceCode = _SourceCode.Replace("{0}", GetMethodName(Name))
                End If
            End If
            Return _SourceCode
        End Get
        Set(ByVal value As String)
            _SourceCode = value
        End Set
    End Property

    Public Sub Serialize(ByVal xw As XmlWriter)
        Dim tmpSourceCode As String = SourceCode
        xw.WriteStartElement("Script")
        xw.WriteAttributeString("TemplateVersion", CStr(TemplateVersion))
        xw.WriteAttributeString("Version", CStr(Version))
        ' Tabs are stored as the text "&#x9;" and Deserialize turns that back into tabs, so any
        ' such literal in user code is read back as a tab.
        xw.WriteAttributeString("SourceCode", SourceCode.Replace(CStr(Chr(9)), "&#x9;"))
        xw.WriteAttributeString("LastEditUser", LastEditUser)
        ' This uses the invariant round-trip format, which Deserialize reads first before falling
        ' back to the current culture.
        xw.WriteAttributeString("LastEditDate", LastEditDate.ToString("o", CultureInfo.InvariantCulture))
        xw.WriteAttributeString("Name", Name)
        ' The trigger is written as its integer value, which Deserialize turns back into the enum
        ' with CInt.
        xw.WriteAttributeString("TriggerEvent", CStr(CInt(TriggerEvent)))
        xw.WriteEndElement()
        SourceCode = tmpSourceCode
    End Sub

    Public Sub Deserialize(ByRef reader As XmlReader)
        ' Nothing changes unless the reader is on a Script element. A missing SourceCode attribute
        ' makes Replace throw, since reader.Item returns Nothing for an absent attribute.
        If reader.LocalName = "Script" Then
            Dim TemplateVer As String = reader.Item("TemplateVersion")
            Dim tmpVersion As String = reader.Item("Version")
            ' Passing the property ByRef copies the result back, so an absent or non-numeric
            ' Version becomes 0.
            Long.TryParse(tmpVersion, Version)
            SourceCode = reader.Item("SourceCode").Replace("&#x9;", CStr(Chr(9)))
            Dim tmpDate As String = reader.Item("LastEditDate")
            ' If neither parse succeeds, the copy-back leaves LastEditDate at DateTime.MinValue.
            If Not DateTime.TryParseExact(tmpDate, "o", CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind, LastEditDate) Then
                DateTime.TryParse(tmpDate, LastEditDate)
            End If
            LastEditUser = reader.Item("LastEditUser")
            Name = reader.Item("Name")
            TriggerEvent = CType(CInt(reader.Item("TriggerEvent")), ScriptManager.Events)
            ' A missing or non-numeric TemplateVersion counts as 0. Example: a Screen script
            ' stored with 2 gives FromVersion 2 and ToVersion 4, so ToV2, ToV3 and ToV4 run in
            ' that order.
            ChangeVersion(CInt(IIf(IsNumeric(TemplateVer), TemplateVer, 0)), TemplateVersion)
        End If
    End Sub

    ''' <summary>
    ''' ToVersion is TemplateVersion (4) when called from Deserialize. Any stored version below 4
    ''' is upgraded to 4.
    ''' </summary>
    Private Sub ChangeVersion(ByVal FromVersion As Integer, ByVal ToVersion As Integer)
        ' When the versions match, no step runs, but the replacements at the end still apply to
        ' every deserialized script.
        If FromVersion <> ToVersion Then
            If TriggerEvent = Scripting.ScriptManager.Events.Screen Then
                If FromVersion = 0 AndAlso ToVersion = 2 Then
                    ToV2()
                ElseIf FromVersion = 2 AndAlso ToVersion = 0 Then
                    FromV2()
                ElseIf FromVersion = 0 AndAlso ToVersion = 3 Then
                    ToV2()
                    ToV3()
                ElseIf FromVersion = 3 AndAlso ToVersion = 0 Then
                    FromV2()
                    FromV3()
                ElseIf FromVersion < 4 AndAlso ToVersion = 4 Then
                    ToV2()
                    ToV3()
                    ToV4()
                ElseIf FromVersion = 4 AndAlso ToVersion = 0 Then
                    FromV4()
                    FromV3()
                    FromV2()
                End If
            Else
                ' Other triggers skip the v2 and v3 steps and take only the v4 rewrite or its
                ' reversal.
                If FromVersion = 4 AndAlso ToVersion = 0 Then
                    FromV4()
                ElseIf FromVersion < 4 AndAlso ToVersion = 4 Then
                    ToV4()
                End If
            End If
        End If
        ' The longer "DRARAVAN.Globals.ACTApp" must be replaced first. Otherwise it would become
        ' "DRARAVAN.ActFwk".
        SourceCode = SourceCode.Replace("DRARAVAN.Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("MetadataManager.MetadataManager", "MetadataManager")
    End Sub

    Private Sub ToV2()
        SourceCode = SourceCode.Replace(v0OnLoad, v2OnLoad)
        SourceCode = SourceCode.Replace(v0OnFieldChange, v2OnFieldChange)
        SourceCode = SourceCode.Replace(v0OnBeforeClose, v2OnBeforeClose)
    End Sub
    Private Sub FromV2()
        SourceCode = SourceCode.Replace(v2OnLoad, v0OnLoad)
        SourceCode = SourceCode.Replace(v2OnFieldChange, v0OnFieldChange)
        SourceCode = SourceCode.Replace(v2OnBeforeClose, v0OnBeforeClose)
    End Sub
    Private Sub ToV3()

    End Sub
    Private Sub FromV3()

    End Sub
    Private Sub ToV4()
        ' These run before the general Globals. rename below, because that rename would otherwise
        ' turn Globals.ACTApp into MetadataManager.ACTApp and neither pattern would match.
        SourceCode = SourceCode.Replace("DRARAVAN.Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("Globals.", "MetadataManager.")
        ' This undoes the general rename for ShowUpdatingForm only, so that call keeps its Globals
        ' prefix.
        SourceCode = SourceCode.Replace("MetadataManager.ShowUpdatingForm", "Globals.ShowUpdatingForm")
        ' Example: Globals.MetadataManager.Foo became MetadataManager.MetadataManager.Foo above
        ' and is collapsed here to MetadataManager.Foo.
        SourceCode = SourceCode.Replace("MetadataManager.MetadataManager", "MetadataManager")
        Dim tmpSource As String = ""
        ' Each line is split on CR, stripped of LF, trimmed and re-indented with one tab plus
        ' CRLF, so nested indentation flattens to one level. The known header lines are dropped
        ' because the new header below writes its own.
        For Each tmpLine As String In SourceCode.Split(CChar(Chr(13)))
            tmpLine = Trim(tmpLine).Replace(CStr(Chr(10)), "")
            If tmpLine <> "'***Click Insert Snippet above to get started***" AndAlso tmpLine <> "'WARNING: Changing these scripts can cause instabilities in ACT!.  Use Caution." AndAlso tmpLine <> "'Click the Reset button above to set the script back to the default." AndAlso tmpLine <> "'Template 1.29.2009" AndAlso tmpLine <> "'Template 1.15.2009" Then
                tmpSource = tmpSource & Chr(9) & tmpLine & Chr(13) & Chr(10)
            End If
        Next
        Dim newSource As String = ""

        newSource = "'***Click Insert Snippet above to get started***" & Chr(13) & Chr(10) & _
         "'WARNING: Changing these scripts can cause instabilities in ACT!.  Use Caution." & Chr(13) & Chr(10) & _
         "'Click the Reset button above to set the script back to the default." & Chr(13) & Chr(10) & _
         "'Template 8.13.2010" & Chr(13) & Chr(10) & Chr(13) & Chr(10) & _
         "Imports ACT.UI" & Chr(13) & Chr(10) & _
         "Imports ACT.Framework" & Chr(13) & Chr(10) & _
         "Imports ACT.Framework.Contacts" & Chr(13) & Chr(10) & _
         "Imports ACT.Framework.Companies" & Chr(13) & Chr(10) & _
          "Imports ACT.Framework.Groups" & Chr(13) & Chr(10)


        ' The class name is Name sanitized as in GetMethodName plus _Script; for example, My
        ' Screen (Main) becomes My_Screen_Main_Script. For any other TriggerEvent, the source is
        ' only the header and Imports.
        Select Case TriggerEvent
            Case Scripting.ScriptManager.Events.Screen
                newSource = newSource & _
    "Public Class " & Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script : Inherits CustomEntityScriptBaseClass" & Chr(13) & Chr(10) & _
    tmpSource & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                ' Screen scripts get the custom-entity base class, whose constructor also takes a
                ' SubEntityForm.
                newSource = newSource & Chr(9) & "Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal SubEntityForm As SubEntityForm, ByVal MetadataManager As MetadataManager)" & _
                Chr(13) & Chr(10) & Chr(9) & Chr(9) & "MyBase.New(ACTFwk, ACTUI, SubEntityForm, MetadataManager)" & Chr(13) & Chr(10) & Chr(9) & "End Sub" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                newSource = newSource & "End Class"
            Case Scripting.ScriptManager.Events.ACT
                newSource = newSource & _
    "Public Class " & Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script : Inherits ACTScriptBaseClass" & Chr(13) & Chr(10) & _
    tmpSource & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                newSource = newSource & Chr(9) & "Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetadataManager)" & _
                Chr(13) & Chr(10) & Chr(9) & Chr(9) & "MyBase.New(ACTFwk, ACTUI, MetadataManager)" & Chr(13) & Chr(10) & Chr(9) & "End Sub" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                newSource = newSource & "End Class" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
            Case Scripting.ScriptManager.Events.ExitField
                newSource = newSource & _
    "Public Class " & Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script : Inherits ExitFieldScriptBaseClass" & Chr(13) & Chr(10) & _
    tmpSource & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                newSource = newSource & Chr(9) & "Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetadataManager)" & _
                Chr(13) & Chr(10) & Chr(9) & Chr(9) & "MyBase.New(ACTFwk, ACTUI, MetadataManager)" & Chr(13) & Chr(10) & Chr(9) & "End Sub" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
                newSource = newSource & "End Class" & Chr(13) & Chr(10) & Chr(13) & Chr(10)
        End Select
        SourceCode = newSource
    End Sub

    ''' <summary>
    ''' Only the prefix rename is reversed, turning every MetadataManager. into Globals., so the
    ''' header and class wrapper written by ToV4 stay.
    ''' </summary>
    Private Sub FromV4()
        SourceCode = SourceCode.Replace("MetadataManager.", "Globals.")
    End Sub

    ''' <summary>
    ''' Example: A-B/C (x) becomes A-B/C_(x), then A-B/C_x, then A_B/C_x, then A_BSlashC_x.
    ''' </summary>
    Private Function GetMethodName(ByVal Name As String) As String
        Return Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash")
    End Function

End Class
End Namespace
