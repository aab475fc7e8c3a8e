' Finds plugin types by loading each DLL in the plugins folder whose file name contains "Panels"
' and sorting its public, concrete types by reflection. Types deriving from BasePanel are
' registered under their static PanelName in a name-to-type table, gated by optional static
' AllowedToUse and LoadCondition members. Other types are sorted by the names of the interfaces
' they implement into drivers, data components and display types. LoadPanelTypes must run before
' the lookup methods, which only read what it filled in. The lookups and IsAllowed read static
' properties from panel types through InvokeMember with no target instance.
Imports System.Reflection

Public Class PluginController
    ''' <summary>
    ''' Maps each panel's PanelName string to its Type. The table is created lazily, so a lookup
    ''' before LoadPanelTypes sees an empty table rather than Nothing.
    ''' </summary>
    Private _PanelTypes As Hashtable
    Private ReadOnly Property PanelTypes() As Hashtable
        Get
            If _PanelTypes Is Nothing Then _PanelTypes = New Hashtable
            Return _PanelTypes
        End Get
    End Property
    ''' <summary>
    ''' Holds only the IPluginDriver instances whose Init returned True.
    ''' </summary>
    Private Drivers As New ArrayList
    ''' <summary>
    ''' Data component types, added only from a DLL that also supplied a driver whose Init
    ''' succeeded.
    ''' </summary>
    Private _Components As New ArrayList
    Friend ReadOnly Property Components() As ArrayList
        Get
            Return _Components
        End Get
    End Property
    ''' <summary>
    ''' Display types are added as soon as they are found, with no driver requirement.
    ''' </summary>
    Private _DisplayTypes As New ArrayList
    Friend ReadOnly Property DisplayTypes() As ArrayList
        Get
            Return _DisplayTypes
        End Get
    End Property

    ''' <summary>
    ''' Names come back in Hashtable key order, which is not the order in which they were loaded.
    ''' </summary>
    Public Function GetPanelTypeNames() As Collection
        Dim items As New Collection
        Dim Item As String
        For Each Item In PanelTypes.Keys
            items.Add(Item)
        Next
        Return items
    End Function
    ''' <summary>
    ''' Returns Nothing for a name that was never registered; the key match is case-sensitive, and a
    ''' Nothing name throws inside ContainsKey.
    ''' </summary>
    Public Function GetPanelType(ByVal PanelName As String) As Type
        If PanelTypes.ContainsKey(PanelName) Then
            Return CType(PanelTypes.Item(PanelName), Type)
        Else
            Return Nothing
        End If
    End Function
    Public Function GetComponentTypes() As ArrayList
        Return Components
    End Function
    ''' <summary>
    ''' An unknown name gets Nothing from the Hashtable indexer and so returns "", as does a type
    ''' with no DisplayGroup property.
    ''' </summary>
    Public Function GetPanelDisplayGroup(ByVal PanelName As String) As String
        Dim requestedType As Type = CType(PanelTypes.Item(PanelName), Type)
        If Not requestedType Is Nothing Then
            If Array.Exists(requestedType.GetProperties, AddressOf Me.predicateDisplayGroup) Then
                ' A Nothing target reads DisplayGroup as a static property; any exception from the
                ' read is not caught in this method.
                Dim DisplayGroup As String = CStr(requestedType.InvokeMember("DisplayGroup", BindingFlags.GetProperty, Nothing, Nothing, Nothing))
                Return DisplayGroup
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Works from a Type rather than the table, so it can name a type that has not been registered.
    ''' Returns "" for Nothing or for a type without PanelName.
    ''' </summary>
    Public Function GetPanelName(ByVal PanelType As Type) As String
        If Not PanelType Is Nothing Then
            If Array.Exists(PanelType.GetProperties, AddressOf Me.predicatePanelName) Then
                Dim PanelName As String = CStr(PanelType.InvokeMember("PanelName", BindingFlags.GetProperty, Nothing, Nothing, Nothing))
                Return PanelName
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' The new panel receives ID as its only constructor argument, so each panel type needs a
    ''' constructor accepting one String.
    ''' </summary>
    Public Function GetNewInstance(ByVal PanelType As Type, ByVal ID As String) As BasePanel
        Return CType(PanelType.Assembly.CreateInstance(PanelType.FullName, True, 0, Nothing, New Object() {ID}, Nothing, Nothing), BasePanel)
    End Function
    ''' <summary>
    ''' Edition "None" allows every panel. Otherwise the panel's static SecurityLevel decides, and
    ''' it defaults to "Express" when the property is missing or reading it throws. For example,
    ''' "Manager" is allowed only when Globals.IsManagerEdition is True, while an unrecognised level
    ''' matches no Case and is refused.
    ''' </summary>
    Public Function IsAllowed(ByVal Panel As Type) As Boolean
        If Globals.Edition = "None" Then Return True
        Dim SecurityLevel As String
        Try
            If Array.Exists(Panel.GetProperties, AddressOf Me.predicateSecurityLevel) Then
                SecurityLevel = CStr(Panel.InvokeMember("SecurityLevel", BindingFlags.GetProperty, Nothing, Nothing, Nothing))
            Else
                SecurityLevel = "Express"
            End If
        Catch ex As Exception
            SecurityLevel = "Express"
        End Try

        Dim Allowed As Boolean = False
        Select Case SecurityLevel
            Case "Express"
                If Globals.IsExpressEdition Then Allowed = True
            Case "Personal"
                If Globals.IsPersonalEdition Then Allowed = True
            Case "Manager"
                If Globals.IsManagerEdition Then Allowed = True
            Case "Admin"
                If Globals.IsAdminEdition Then Allowed = True
            Case "Alerts"
                If Globals.IsAlertsEdition Then Allowed = True
            Case "WelvoVia Results"
                If Globals.IsWelvoViaEdition Then Allowed = True
        End Select
        Return Allowed
    End Function

    ''' <summary>
    ''' Appends to the shared tables on each call. A panel name registered twice makes Hashtable.Add
    ''' throw, and the per-type handler logs it and keeps the first entry.
    ''' </summary>
    Public Sub LoadPanelTypes()
        Logging.WriteToLog("Loading Plugins", Logging.DiagnosticLevel.InfoLog)
        Logging.WriteToLog("Plugin Folder: " & Globals.PluginsFolder, Logging.DiagnosticLevel.InfoLog)
        Dim Directory As String = Globals.PluginsFolder
        Dim ThisAssembly As Assembly = Nothing

        ' With no plugins folder, the call is logged and nothing is loaded.
        If Not System.IO.Directory.Exists(Directory) Then
            Logging.WriteToLog("Cannot find plugins folder", Logging.DiagnosticLevel.ErrorLog)
            Exit Sub
        Else
            Dim DLLs As String() = System.IO.Directory.GetFileSystemEntries(Directory, "*.dll")
            Logging.WriteToLog("Found " & DLLs.Length & " dll files in the plugins folder", Logging.DiagnosticLevel.InfoLog)

            Dim I As Integer
            For I = 0 To DLLs.Length - 1
                Try
                    Logging.WriteToLog("Checking " & DLLs(I) & " to see if it is valid.", Logging.DiagnosticLevel.InfoLog)
                    ' IndexOf is case-sensitive, so only file names containing "Panels" exactly as
                    ' written are loaded, and the other DLLs in the folder are ignored.
                    If System.IO.Path.GetFileName(DLLs(I)).IndexOf("Panels") >= 0 Then
                        Logging.WriteToLog("Found a Panels dll file " & DLLs(I), Logging.DiagnosticLevel.InfoLog)
                        ThisAssembly = Assembly.LoadFrom(DLLs(I))
                        Dim assemblyTypes As Type() = Nothing
                        ' If some types in this file fail to load, the failures are logged and
                        ' only the types that did load are checked.
                        Try
                            ' Any other exception from LoadFrom or GetTypes goes to the outer
                            ' handlers, which abandon only this DLL.
                            assemblyTypes = ThisAssembly.GetTypes
                        Catch ex As ReflectionTypeLoadException
                            If Not ex.LoaderExceptions Is Nothing Then
                                For Each loadEx As Exception In ex.LoaderExceptions
                                    If Not loadEx Is Nothing Then Logging.WriteToLog("RTLE0: " & loadEx.ToString, Logging.DiagnosticLevel.ErrorLog)
                                Next
                                If ex.LoaderExceptions(0).Message.Contains("Could not load file or assembly 'Act.Framework") Then
                                End If
                            End If
                            ' Types holds Nothing for each class that failed, so those entries are
                            ' filtered out before the loop.
                            If Not ex.Types Is Nothing Then assemblyTypes = Array.FindAll(ex.Types, Function(t As Type) Not t Is Nothing)
                        End Try
                        If Not assemblyTypes Is Nothing Then
                            ' Reset for each DLL, so a driver in one file never validates
                            ' components in another.
                            Dim IsValidComponent As Boolean = False
                            Dim ComponentTypes As New ArrayList
                            For Each PanelType In assemblyTypes
                                Try
                                    ' The Abstract flag also covers interfaces, so only concrete
                                    ' public classes reach the BasePanel check and the interface
                                    ' scan.
                                    If PanelType.IsPublic AndAlso Not (PanelType.Attributes And TypeAttributes.Abstract) = TypeAttributes.Abstract Then
                                        If IsOfTypeBaseControl(PanelType) Then

                                            Try
                                                ' When AllowedToUse exists, it must report True, and
                                                ' a LoadCondition member must then also exist and
                                                ' return True. Without AllowedToUse, LoadCondition
                                                ' alone decides when present; otherwise the type is
                                                ' registered outright.
                                                If Array.Exists(PanelType.GetMembers, AddressOf Me.predicateAllowedToUse) Then
                                                    If PanelType.InvokeMember("AllowedToUse", BindingFlags.GetProperty, Nothing, Nothing, Nothing) = True Then
                                                        If Array.Exists(PanelType.GetMembers, AddressOf Me.predicateLoadCondition) Then
                                                            ' LoadCondition is invoked as a static method with
                                                            ' no arguments. An exception while calling it lands
                                                            ' in the handler below and skips only this type.
                                                            If PanelType.InvokeMember("LoadCondition", BindingFlags.InvokeMethod, Nothing, Nothing, Nothing) = True Then
                                                                Logging.WriteToLog("Found valid panel - " & PanelType.InvokeMember("PanelName", BindingFlags.GetProperty, Nothing, Nothing, Nothing), Logging.DiagnosticLevel.InfoLog)
                                                                ' The static PanelName becomes the key, and the same
                                                                ' value is read again for the log line above.
                                                                PanelTypes.Add(PanelType.InvokeMember("PanelName", BindingFlags.GetProperty, Nothing, Nothing, Nothing), PanelType)
                                                            End If
                                                        End If
                                                    End If
                                                Else
                                                    If Array.Exists(PanelType.GetMembers, AddressOf Me.predicateLoadCondition) Then
                                                        If PanelType.InvokeMember("LoadCondition", BindingFlags.InvokeMethod, Nothing, Nothing, Nothing) = True Then
                                                            Logging.WriteToLog("Found valid panel - " & PanelType.InvokeMember("PanelName", BindingFlags.GetProperty, Nothing, Nothing, Nothing), Logging.DiagnosticLevel.InfoLog)
                                                            PanelTypes.Add(PanelType.InvokeMember("PanelName", BindingFlags.GetProperty, Nothing, Nothing, Nothing), PanelType)
                                                        End If
                                                    Else
                                                        Logging.WriteToLog("Found valid panel - " & PanelType.InvokeMember("PanelName", BindingFlags.GetProperty, Nothing, Nothing, Nothing), Logging.DiagnosticLevel.InfoLog)
                                                        PanelTypes.Add(PanelType.InvokeMember("PanelName", BindingFlags.GetProperty, Nothing, Nothing, Nothing), PanelType)
                                                    End If
                                                End If
                                            Catch ex As Exception
                                                Logging.WriteToLog("There was an error evaluating potential plugins: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                                            End Try
                                        Else
                                            ' Types outside BasePanel are matched by the
                                            ' interface's simple name only, so an interface of
                                            ' that name from any namespace counts.
                                            Dim InterfaceTypes As Type() = PanelType.GetInterfaces
                                            For Each T In InterfaceTypes
                                                If T.Name = "IPluginDriver" Then
                                                    ' Drivers are built with their parameterless
                                                    ' constructor. A driver whose Init returns False is
                                                    ' discarded and does not validate the DLL's
                                                    ' components.
                                                    Dim Driver As IPluginDriver = CType(Activator.CreateInstance(PanelType), IPluginDriver)
                                                    Logging.WriteToLog("Found plugin driver in " & DLLs(I), Logging.DiagnosticLevel.InfoLog)
                                                    If Driver.Init Then
                                                        Drivers.Add(Driver)
                                                        IsValidComponent = True
                                                    End If
                                                ElseIf T.Name = "IDataComponent" Then
                                                    Logging.WriteToLog("Found data component " & PanelType.Name, Logging.DiagnosticLevel.InfoLog)
                                                    ' Held back until every type of the DLL has been
                                                    ' seen, so a driver listed after its components
                                                    ' still validates them.
                                                    ComponentTypes.Add(PanelType)
                                                ElseIf T.Name = "IDisplayType" Then
                                                    Logging.WriteToLog("Found display type " & PanelType.Name, Logging.DiagnosticLevel.InfoLog)
                                                    DisplayTypes.Add(PanelType)
                                                End If
                                            Next T
                                        End If
                                    End If
                                Catch ex As ReflectionTypeLoadException
                                    For Each loadEx As Exception In ex.LoaderExceptions
                                        Logging.WriteToLog("RTLE: " & loadEx.ToString, Logging.DiagnosticLevel.ErrorLog)
                                    Next
                                Catch ex As TypeLoadException
                                    Logging.WriteToLog("TLE: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                                    If Not ex.InnerException Is Nothing Then
                                        Logging.WriteToLog("TLE Inner: " & ex.InnerException.ToString, Logging.DiagnosticLevel.ErrorLog)
                                    End If
                                Catch ex As Exception
                                    Logging.WriteToLog("Ex: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                                End Try
                            Next
                            For Each PanelType In ComponentTypes
                                ' only go through the process of adding to components if it has a valid driver
                                If IsValidComponent Then Components.Add(PanelType)
                            Next PanelType
                        End If
                    End If
                Catch ex As ReflectionTypeLoadException
                    ' Reached when loading or scanning the file fails outside the inner handlers;
                    ' each loader exception and its inner exception are logged, and the loop goes
                    ' on to the next DLL.
                    Logging.WriteToLog("RTLE1: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                    For Each loadEx As Exception In ex.LoaderExceptions
                        Logging.WriteToLog("RTLE1: " & loadEx.ToString, Logging.DiagnosticLevel.ErrorLog)
                        If Not loadEx.InnerException Is Nothing Then
                            Logging.WriteToLog("TLE1 Inner: " & loadEx.InnerException.ToString, Logging.DiagnosticLevel.ErrorLog)
                        End If
                    Next
                Catch ex As TypeLoadException
                    Logging.WriteToLog("TLE1: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                    If Not ex.InnerException Is Nothing Then
                        Logging.WriteToLog("TLE1 Inner: " & ex.InnerException.ToString, Logging.DiagnosticLevel.ErrorLog)
                    End If
                Catch ex As Exception
                    Logging.WriteToLog("Ex1: " & ex.ToString, Logging.DiagnosticLevel.ErrorLog)
                End Try
            Next I
        End If
    End Sub
    ''' <summary>
    ''' Matches by member name only, so a field or method named AllowedToUse also counts.
    ''' Array.Exists calls it for each member until one matches.
    ''' </summary>
    Private Function predicateAllowedToUse(Of T As MemberInfo)(ByVal item As T) As Boolean
        If item.Name = "AllowedToUse" Then Return True Else Return False
    End Function
    Private Function predicateLoadCondition(Of T As MemberInfo)(ByVal item As T) As Boolean
        If item.Name = "LoadCondition" Then Return True Else Return False
    End Function
    ''' <summary>
    ''' This predicate and the two below run over GetProperties only, and each returns True for a
    ''' property whose name matches exactly.
    ''' </summary>
    Private Function predicateSecurityLevel(Of T As PropertyInfo)(ByVal item As T) As Boolean
        If item.Name = "SecurityLevel" Then Return True Else Return False
    End Function
    Private Function predicateDisplayGroup(Of T As PropertyInfo)(ByVal item As T) As Boolean
        If item.Name = "DisplayGroup" Then Return True Else Return False
    End Function
    Private Function predicatePanelName(Of T As PropertyInfo)(ByVal item As T) As Boolean
        If item.Name = "PanelName" Then Return True Else Return False
    End Function
    ''' <summary>
    ''' Walks the BaseType links upward. For Foo inheriting Bar inheriting BasePanel, Foo's parent
    ''' is Bar, so it recurses, and Bar's parent is BasePanel, giving True. Reaching Object gives
    ''' False, so BasePanel itself is not counted.
    ''' </summary>
    Private Function IsOfTypeBaseControl(ByVal Type As Type) As Boolean
        If Type.BaseType Is GetType(BasePanel) Then
            Return True
        ElseIf Not Type.BaseType Is GetType(Object) Then
            Return IsOfTypeBaseControl(Type.BaseType)
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Follows the same walk but returns the BasePanel type itself when it is found, or Nothing
    ''' when the chain ends at Object.
    ''' </summary>
    Private Function GetInnerBaseControl(ByVal Type As Type) As Type
        If Type.BaseType Is GetType(BasePanel) Then
            Return Type.BaseType
        ElseIf Not Type.BaseType Is GetType(Object) Then
            Return GetInnerBaseControl(Type.BaseType)
        Else
            Return Nothing
        End If
    End Function
End Class
