Imports System.Xml
Imports WelvoVia.Designer.Layout
Namespace Scripting
Public Class Script : Implements ILockableItem
	Private Property MetadataManager As MetaDataManager
	''' <summary>
	''' The manager passed here is used later by DisabledReason and IsDisabled, both for the
	''' activation check and to build a SolutionPlaceHelper for the purchase checks.
	''' </summary>
	Public Sub New(ByVal MetadataManager As MetaDataManager)
		Me.MetadataManager = MetadataManager
	End Sub

    Private _Screen As Screen
    Private _LastEditUser As String
    Private _LastEditDate As Date
    Private _Field As Field
    Private _SourceCode As String
    ''' <summary>
    ''' Stays 0 unless it is assigned or read from the "Version" attribute in Deserialize.
    ''' </summary>
    Private _Version As Int64 = 0
    Private _TriggerEvent As ScriptManager.Events
    Private _Name As String
    ''' <summary>
    ''' Template version this class produces. Deserialize passes it to ChangeVersion as the target,
    ''' so stored source is migrated up to this level. It is only set here.
    ''' </summary>
    Private _TemplateVersion As Integer = 4

    ''' <summary>
    ''' Raw manual flag. IsDisabled can report True even when this is False, but Serialize writes
    ''' this raw value.
    ''' </summary>
    Private _IsDisabled As Boolean = False
    Private _IsLocked As Boolean = False
    Private _LockInfo As LockInfo

    ''' <summary>
    ''' The v0 and v2 handler signatures are swapped by exact text match in ToV2 and FromV2. A line
    ''' whose spacing or casing differs from these constants is left unchanged.
    ''' </summary>
    Private Const v0OnLoad As String = "Public Sub OnLoad(e as ScriptOnLoadEventArgs) Implements IScript.OnLoad"
    Private Const v0OnBeforeClose As String = "Public Sub OnBeforeClose(e as ScriptOnBeforeCloseEventArgs) Implements IScript.OnBeforeClose"
    Private Const v0OnFieldChange As String = "Public Sub OnFieldChange(e as ScriptOnFieldChangeEventArgs) Implements IScript.OnFieldChange"

    Private Const v2OnLoad As String = "Public Overrides Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)"
    Private Const v2OnBeforeClose As String = "Public Overrides Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs)"
    Private Const v2OnFieldChange As String = "Public Overrides Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs)"

    Public Property Field() As Field
        Get
            Return _Field
        End Get
        Set(ByVal value As Field)
            ' Setting a field also points that field's Script back at this object, so the link
            ' works from both sides.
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

    Public Property Name() As String
        Get
            ' Screen takes precedence over Field, and _Name is used only when neither is set. For
            ' example, a screen named "My Screen-1" yields "My_Screen_1".
            If Not Screen Is Nothing Then
                Return Screen.Name.Replace(" ", "_").Replace("-", "_")
            ElseIf Not Me.Field Is Nothing Then
                ' For entity "Orders" and field "Ship/Date" this gives
                ' "Orders__field__ShipSlashDate". Only the field part is cleaned; the entity's
                ' DisplayName is used as is.
                Return Me.Field.Entity.DisplayName & "__field__" & Me.Field.DisplayName.Replace(" ", "_").Replace("-", "_").Replace("/", "Slash")
            Else
                Return _Name
            End If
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
            ' This check is also true for Nothing, because VB compares Nothing equal to "". An
            ' unset script therefore gets a default body on first read, and that body is cached in
            ' _SourceCode.
            If _SourceCode = "" Then
                If Not Screen Is Nothing Then
                    ' The {0} placeholder in the resource text is filled with the cleaned name, so
                    ' the generated method name has no spaces, brackets, hyphens or slashes.
                    _SourceCode = My.Resources.DefaultScript
                    _SourceCode = _SourceCode.Replace("{0}", GetMethodName(Name))

                ElseIf Not Me.Field Is Nothing Then
                    _SourceCode = My.Resources.DefaultFieldExitScript
                    _SourceCode = _SourceCode.Replace("{0}", GetMethodName(Name))

                ElseIf TriggerEvent = ScriptManager.Events.ACT Then
                    _SourceCode = My.Resources.DefaultACTScript
                    _SourceCode = _SourceCode.Replace("{0}", GetMethodName(Name))

                End If
                ' If none of the three cases applies, the value stays empty and is returned as is;
                ' a later read tries again.
                Return _SourceCode
            Else
                Return _SourceCode
            End If
        End Get
        Set(ByVal value As String)
            _SourceCode = value
        End Set
    End Property

    ''' <summary>
    ''' An empty string means the item is usable. The checks run in the same order as in IsDisabled,
    ''' so a non-empty reason matches IsDisabled returning True. Keep the two in step when either
    ''' changes.
    ''' </summary>
    Public ReadOnly Property DisabledReason As String Implements ILockableItem.DisabledReason
        Get
            If Not MetadataManager.IsActivated() Then
                Return "Designer is not activated."
            ElseIf Not Me.LockInfo Is Nothing Then
                Dim sh As New SolutionPlaceHelper(MetadataManager)
                ' The item needs both a purchase of the SKU and the current user on that SKU's
                ' per-user list. Either missing gives the "not purchased" reason.
                If sh.IsSKUPurchased(LockInfo.ProductSKU) AndAlso sh.IsUserInPerUserLicenseList(LockInfo.ProductSKU) Then
                    Dim purchase As Store.Purchase = sh.GetPurchase(LockInfo.ProductSKU)
                    If sh.IsCompatibleACTDesignerVersion(purchase) Then
                        Return ""
                    Else
                        Return "The ACT! or Designer version is not compatible with this item."
                    End If
                Else
                    Return "You have not purchased this item"
                End If
            ElseIf _IsDisabled Then
                Return "This item has been manually disabled."
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' An unactivated designer, or a locked item without a valid and compatible purchase, reports
    ''' disabled whatever _IsDisabled holds. Only in the remaining cases does the manual flag
    ''' decide.
    ''' </summary>
    Public Property IsDisabled() As Boolean Implements ILockableItem.IsDisabled
        Get
            If Not MetadataManager.IsActivated() Then
                Return True
            ElseIf Not Me.LockInfo Is Nothing Then
                Dim sh As New SolutionPlaceHelper(MetadataManager)
                If sh.IsSKUPurchased(LockInfo.ProductSKU) AndAlso sh.IsUserInPerUserLicenseList(LockInfo.ProductSKU) Then
                    Dim purchase As Store.Purchase = sh.GetPurchase(LockInfo.ProductSKU)
                    If sh.IsCompatibleACTDesignerVersion(purchase) Then
                        Return _IsDisabled
                    Else
                        Return True
                    End If
                Else
                    Return True
                End If
            Else
                Return _IsDisabled
            End If
        End Get
        Set(ByVal value As Boolean)
            _IsDisabled = value
        End Set
    End Property

    Public Property IsLocked() As Boolean Implements ILockableItem.IsLocked
        Get
            ' A manual unlock recorded in LockInfo overrides the stored flag, so IsLocked reads
            ' False while _IsLocked may still be True.
            If Not Me.LockInfo Is Nothing AndAlso Me.LockInfo.IsManuallyUnlocked Then Return False
            Return _IsLocked
        End Get
        Set(ByVal value As Boolean)
            _IsLocked = value
        End Set
    End Property

    ''' <summary>
    ''' Passing True bypasses the manual-unlock override and returns the stored flag. The result is
    ''' typed Object.
    ''' </summary>
    Public ReadOnly Property IsLocked(ByVal ShowRealValue As Boolean) As Object
        Get
            If ShowRealValue Then
                Return _IsLocked
            Else
                Return Me.IsLocked
            End If
        End Get
    End Property

    Public Property LockInfo() As LockInfo Implements ILockableItem.LockInfo
        Get
            Return _LockInfo
        End Get
        Set(ByVal value As LockInfo)
            _LockInfo = value
        End Set
    End Property

    Public Sub Serialize(ByVal xw As XmlWriter)

        ' Reading SourceCode here may generate and cache the default body before it is written.
        ' The value is assigned back after the element is closed.
        Dim oldSourceCode As String = SourceCode

        xw.WriteStartElement("Script")
        xw.WriteAttributeString("TemplateVersion", TemplateVersion)
        xw.WriteAttributeString("Version", Version)
        ' A tab is written as the literal text "&#x9;", and Deserialize turns that text back into
        ' a tab.
        xw.WriteAttributeString("SourceCode", SourceCode.Replace(ControlChars.Tab, "&#x9;"))
        xw.WriteAttributeString("LastEditUser", LastEditUser)
        ' The round-trip "o" format with the invariant culture keeps the stored date independent
        ' of the machine's regional settings.
        xw.WriteAttributeString("LastEditDate", LastEditDate.ToString("o", Globalization.CultureInfo.InvariantCulture))
        xw.WriteAttributeString("Name", Name)
        ' The enum goes through VB string conversion, so it is stored as its numeric value.
        ' Deserialize converts it back the same way.
        xw.WriteAttributeString("TriggerEvent", TriggerEvent)
        xw.WriteAttributeString("IsDisabled", _IsDisabled)
        xw.WriteAttributeString("IsLocked", _IsLocked)

        ' The LockInfo child element is written only when lock data exists. Deserialize recreates
        ' LockInfo only when it finds this element.
        If Not Me.LockInfo Is Nothing Then
            xw.WriteStartElement("LockInfo")
            xw.WriteAttributeString("ProductSKU", LockInfo.ProductSKU)
            xw.WriteAttributeString("Company", LockInfo.Company)
            xw.WriteAttributeString("Name", LockInfo.Name)
            xw.WriteAttributeString("Phone", LockInfo.Phone)
            xw.WriteAttributeString("Website", LockInfo.Website)
            xw.WriteAttributeString("Password", LockInfo.Password)
            xw.WriteAttributeString("ProductVersion", LockInfo.ProductVersion)
            xw.WriteEndElement()
        End If

        xw.WriteEndElement()

        SourceCode = oldSourceCode

    End Sub

    ''' <summary>
    ''' Expects the reader on a Script start element. When the element has children, the loop below
    ''' leaves the reader on the closing Script tag.
    ''' </summary>
    Public Sub Deserialize(ByRef reader As XmlReader)

        If reader.LocalName = "Script" Then
            Dim tv As String = reader("TemplateVersion")

            ' TryParse writes back through the Version setter, so an unparsable value sets Version
            ' to 0.
            Long.TryParse(reader("Version"), Version)

            ' SourceCode, Name and TriggerEvent must all be set before ChangeVersion runs.
            ' Migration rewrites SourceCode, branches on TriggerEvent, and ToV4 builds the class
            ' name from Name.
            SourceCode = reader("SourceCode").Replace("&#x9;", ControlChars.Tab)

            Dim lastEditDateString As String = reader("LastEditDate")
            ' On a parse failure TryParse yields Date.MinValue, which is then stored through the
            ' setter.
            Date.TryParse(lastEditDateString, LastEditDate)

            LastEditUser = reader("LastEditUser")

            Name = reader("Name")
            TriggerEvent = reader("TriggerEvent")

            ' A missing or non-numeric TemplateVersion is treated as 0, so such a script takes the
            ' full migration path up to TemplateVersion.
            ChangeVersion(CInt(IIf(IsNumeric(tv), tv, 0)), TemplateVersion)

            Dim isDisabledString As String = reader("IsDisabled")
            ' TryParse passes the value back through the setter, so _IsDisabled receives the
            ' parsed value; text other than True or False sets it to False.
            If Not Boolean.TryParse(isDisabledString, IsDisabled) Then IsDisabled = False

            Dim isLockedString As String = reader("IsLocked")
            If Not Boolean.TryParse(isLockedString, IsLocked) Then IsLocked = False

            ' An empty Script element has no children, so the reader is not advanced.
            If Not reader.IsEmptyElement Then
                Dim retry As Boolean
                Do
                    retry = False
                    ' Each pass reads one node. Only a LockInfo start element is handled, and any
                    ' other node is skipped until the closing Script tag ends the loop.
                    reader.Read()

                    If reader.NodeType = XmlNodeType.Element Then
                        Select Case reader.LocalName
                            Case "LockInfo"
                                retry = False
                                LockInfo = New LockInfo()
                                LockInfo.ProductSKU = reader("ProductSKU")
                                LockInfo.Company = reader("Company")
                                LockInfo.Name = reader("Name")
                                LockInfo.Phone = reader("Phone")
                                LockInfo.Website = reader("Website")
                                LockInfo.Password = reader("Password")
                                Dim pvString As String = reader("ProductVersion")
                                Dim pv As Decimal
                                ' A missing or non-numeric ProductVersion becomes 0 instead of
                                ' failing the load.
                                If Decimal.TryParse(pvString, pv) Then
                                    LockInfo.ProductVersion = pv
                                Else
                                    LockInfo.ProductVersion = 0D
                                End If
                        End Select
                    End If
                Loop While reader.NodeType <> XmlNodeType.EndElement OrElse reader.LocalName <> "Script"
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the text migrations between template versions.
    ''' </summary>
    Private Sub ChangeVersion(ByVal FromVersion As Integer, ByVal ToVersion As Integer)
        If FromVersion <> ToVersion Then
            ' Screen scripts step through every template level. For example, from 0 to 4 the
            ' script runs ToV2, ToV3 and then ToV4. Other trigger types go straight between 4 and
            ' 0 with ToV4 or FromV4.
            If TriggerEvent = ScriptManager.Events.Screen Then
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
                If FromVersion = 4 AndAlso ToVersion = 0 Then
                    FromV4()
                ElseIf FromVersion < 4 AndAlso ToVersion = 4 Then
                    ToV4()
                End If
            End If
        End If

        ' These renames run even when the versions already match. The longer qualified form is
        ' replaced first so it becomes exactly "ActFwk" rather than keeping its leading part.
        SourceCode = SourceCode.Replace("DRARAVAN.Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("MetadataManager.MetadataManager", "MetadataManager")
    End Sub

    ''' <summary>
    ''' Rewrites v0 interface-style handler signatures into v2 override signatures. FromV2 applies
    ''' the same pairs in reverse.
    ''' </summary>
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

    ''' <summary>
    ''' No text changes are made at this step; the chains still call it between ToV2 and ToV4.
    ''' </summary>
    Private Sub ToV3()

    End Sub

    Private Sub FromV3()

    End Sub

    Private Sub ToV4()
        ' The order matters here. The longest prefix is replaced first, then every remaining
        ' "Globals." becomes "MetadataManager.".
        SourceCode = SourceCode.Replace("DRARAVAN.Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("Globals.ACTApp", "ActFwk")
        SourceCode = SourceCode.Replace("Globals.", "MetadataManager.")
        ' This undoes the previous line for one member. "Globals.ShowUpdatingForm" becomes
        ' "MetadataManager.ShowUpdatingForm" and then returns to "Globals.ShowUpdatingForm".
        SourceCode = SourceCode.Replace("MetadataManager.ShowUpdatingForm", "Globals.ShowUpdatingForm")
        SourceCode = SourceCode.Replace("MetadataManager.MetadataManager", "MetadataManager")
        Dim FinalSource As String

        Dim [imports] As String = ""
        ' Each piece is trimmed and stripped of line feeds, then re-indented with one tab. Every
        ' kept line, including the old method bodies, ends up inside the generated class.
        For Each line As String In SourceCode.Split(vbCrLf)
            line = Trim(line).Replace(vbLf, "")
            ' The old template header lines are dropped so they are not repeated under the new
            ' header written below.
            If line <> _
                "'***Click Insert Snippet above to get started***" AndAlso _
                line <> "'WARNING: Changing these scripts can cause instabilities in ACT!.  Use Caution." AndAlso _
                line <> "'Click the Reset button above to set the script back to the default." AndAlso _
                line <> "'Template 1.29.2009" AndAlso _
                line <> "'Template 1.15.2009" Then
                [imports] &= ControlChars.Tab & line & vbCrLf
            End If
        Next

        FinalSource = ""
        ' The new header and Imports lines open the rebuilt source, and the class declaration
        ' chosen by TriggerEvent follows.
        FinalSource = "'***Click Insert Snippet above to get started***" & vbCrLf & _
                                "'WARNING: Changing these scripts can cause instabilities in ACT!.  Use Caution." & vbCrLf & _
                                "'Click the Reset button above to set the script back to the default." & vbCrLf & _
                                "'Template 8.13.2010" & vbCrLf & vbCrLf & _
                                "Imports ACT.UI" & vbCrLf & _
                                "Imports ACT.Framework" & vbCrLf & _
                                "Imports ACT.Framework.Contacts" & vbCrLf & _
                                "Imports ACT.Framework.Companies" & vbCrLf & _
                                "Imports ACT.Framework.Groups" & vbCrLf

        Select Case TriggerEvent
            Case ScriptManager.Events.Screen
                ' The class name is the cleaned Name plus "_Script"; for example, "Sales (East)"
                ' gives "Sales_East_Script". After the declaration come the kept old lines, then a
                ' constructor that forwards to the base class.
                FinalSource = FinalSource & "Public Class " & Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script : Inherits CustomEntityScriptBaseClass" & vbCrLf
                FinalSource = FinalSource & [imports] & vbCrLf & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & "Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal SubEntityForm As SubEntityForm, ByVal MetadataManager As MetadataManager)" & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & ControlChars.Tab & "MyBase.New(ACTFwk, ACTUI, SubEntityForm, MetadataManager)" & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & "End Sub" & vbCrLf & vbCrLf
                FinalSource = FinalSource & "End Class"
            ' Events.ACT scripts inherit ACTScriptBaseClass, and their constructor takes no
            ' SubEntityForm.
            Case ScriptManager.Events.ACT
                FinalSource = FinalSource & "Public Class " & Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script : Inherits ACTScriptBaseClass" & vbCrLf
                FinalSource = FinalSource & [imports] & vbCrLf & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & "Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetadataManager)" & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & ControlChars.Tab & "MyBase.New(ACTFwk, ACTUI, MetadataManager)" & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & "End Sub" & vbCrLf & vbCrLf
                FinalSource = FinalSource & "End Class" & vbCrLf & vbCrLf
            ' ExitField scripts use the same constructor shape as the Events.ACT case but inherit
            ' ExitFieldScriptBaseClass.
            Case ScriptManager.Events.ExitField
                FinalSource = FinalSource & "Public Class " & Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash") & "_Script : Inherits ExitFieldScriptBaseClass" & vbCrLf
                FinalSource = FinalSource & [imports] & vbCrLf & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & "Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetadataManager)" & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & ControlChars.Tab & "MyBase.New(ACTFwk, ACTUI, MetadataManager)" & vbCrLf
                FinalSource = FinalSource & ControlChars.Tab & "End Sub" & vbCrLf & vbCrLf
                FinalSource = FinalSource & "End Class" & vbCrLf & vbCrLf

        End Select
        ' If TriggerEvent matches none of the three cases, the source becomes only the header and
        ' Imports lines.
        SourceCode = FinalSource
    End Sub
    ''' <summary>
    ''' Only reverses the prefix rename; the class wrapper added by ToV4 stays in place.
    ''' </summary>
    Private Sub FromV4()
        SourceCode = SourceCode.Replace("MetadataManager.", "Globals.")
    End Sub
    ''' <summary>
    ''' Applies the same character cleaning as the class name in ToV4, so generated method names and
    ''' class names follow one rule.
    ''' </summary>
    Private Function GetMethodName(ByVal Name As String) As String
        Return Name.Replace(" ", "_").Replace("(", "").Replace(")", "").Replace("-", "_").Replace("/", "Slash")
    End Function
End Class
End Namespace
