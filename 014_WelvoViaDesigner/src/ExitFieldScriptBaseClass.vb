Imports System
Imports ACT.UI
Imports ACT.Framework
Imports ACT.Framework.Contacts
Imports ACT.Framework.Companies
Imports ACT.Framework.Groups
Imports ACT.Framework.ComponentModel
Imports ACT.UI.PickList

Imports ACT.Shared.Windows.Forms
Imports System.Windows.Forms

''' <summary>
''' Base class for field-exit scripts. It routes each exit to FieldChanged or CheckboxChanged and
''' lets scripts read and set fields on a record.
''' </summary>
Public Class ExitFieldScriptBaseClass : Implements IExitFieldScript

    Public ACTFwk As Act.Framework.ActFramework
    Public ACTUI As Act.UI.ActApplication
    Public MetadataManager As MetaDataManager
    Private _Version As String = "1.0"

    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetaDataManager)
        Me.ACTFwk = ACTFwk
        Me.ACTUI = ACTUI
        Me.MetadataManager = MetadataManager
    End Sub

    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property

    Public Sub Run(ByVal e As ExitFieldScriptRunEventArgs) Implements IExitFieldScript.Run
        ' A control that derives from CheckBox goes to CheckboxChanged; every other control is
        ' cast to BasePickListControl.
        If e.Args(1).GetType.IsSubclassOf(GetType(System.Windows.Forms.CheckBox)) Then
            CheckboxChanged(CType(e.Args(1), ActCheckBox), CType(e.Args(0), System.Windows.Forms.Control), CType(e.Args(2), DBFieldDescriptor))
        Else
            FieldChanged(CType(e.Args(1), BasePickListControl), CType(e.Args(0), System.Windows.Forms.Control), CType(e.Args(2), DBFieldDescriptor))
        End If

    End Sub

    ''' <summary>
    ''' This will set the value of the given field on the CURRENT form's component.
    ''' </summary>
    ''' <param name="Field">The field that this method should set the value for.</param>
    ''' <param name="Value">The value that should be set on the current component.</param>
    Public Overridable Sub SetValue(ByVal Field As String, ByVal Value As Object)
        ' Get the current component for the view that the user is in.
        Dim Component As Object = Nothing
        ' The view is picked by a case-insensitive substring of the view name, tested as contact,
        ' then company, then group. In any other view nothing is set.
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            Component = MetadataManager.ActUI.ApplicationState.CurrentContact
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            Component = MetadataManager.ActUI.ApplicationState.CurrentCompany
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            Component = MetadataManager.ActUI.ApplicationState.CurrentGroup
        End If

        If Not Component Is Nothing Then
            SetValue(Component, Field, Value, False)
        End If
    End Sub

    ''' <summary>
    ''' This will set the value of the given field on the given component.
    ''' </summary>
    ''' <param name="Component">The component that this method should set the value on. Must be Contact, a Company, or a Group Component.</param>
    ''' <param name="Field">The field that this method should set the value for.</param>
    ''' <param name="Value">The value that should be set on the current component.</param>
    ''' <param name="UpdateComponent">Specifies that the component should be updated and saved after setting the value.</param>
    Public Overridable Sub SetValue(ByVal Component As Object, ByVal Field As String, ByVal Value As Object, Optional ByVal UpdateComponent As Boolean = False)
        ' The empty table name means the standard Contact, Company or Group tables are used.
        SetValue(Component, "", Field, Value, UpdateComponent)
    End Sub

    Public Overridable Sub SetValue(ByVal Component As Object, ByVal CustomTable As String, ByVal Field As String, ByVal Value As Object, Optional ByVal UpdateComponent As Boolean = False)
        Dim ComponentType As MetaDataManager.EntityTypes
        If Component Is Nothing Then Exit Sub
        ' Types are matched exactly, not by inheritance.
        If Component.GetType Is GetType(Act.Framework.Contacts.Contact) Then
            ComponentType = MetaDataManager.EntityTypes.Contact
        ElseIf Component.GetType Is GetType(Act.Framework.Companies.Company) Then
            ComponentType = MetaDataManager.EntityTypes.Company
        ElseIf Component.GetType Is GetType(Act.Framework.Groups.Group) Then
            ComponentType = MetaDataManager.EntityTypes.Group
        ElseIf Component.GetType Is GetType(Act.Framework.CustomEntities.CustomSubEntity) Then
            ComponentType = MetaDataManager.EntityTypes.CustomEntity
            ' A custom sub-entity cannot be resolved without its table name, so the call does
            ' nothing.
            If CustomTable = "" Then
                Exit Sub
            End If
        End If

        If Not Component Is Nothing Then
            Dim ACTField As Field
            If ComponentType = MetaDataManager.EntityTypes.CustomEntity Then
                ACTField = MetadataManager.CTM.CustomTable(CustomTable).GetField(Field)
            Else
                ACTField = MetadataManager.ATM(ComponentType).GetField(Field)
            End If


            If Not ACTField Is Nothing Then
                Select Case ACTField.ACTFieldType
                    Case MetaDataManager.FieldDataTypes.NUMERIC
                        ACTField.SetValue(Component, CDec(Value))
                    Case MetaDataManager.FieldDataTypes.DATE, MetaDataManager.FieldDataTypes.DATETIME, MetaDataManager.FieldDataTypes.TIME
                        Dim theTime As DateTime
                        ' The value goes through its string form; if it cannot be parsed, the
                        ' field is left unchanged rather than an error being raised.
                        If DateTime.TryParse(CStr(Value), theTime) Then
                            ACTField.SetValue(Component, theTime)
                        End If
                    Case MetaDataManager.FieldDataTypes.INTEGER
                        ' CInt rounds fractions to the nearest even number (2.5 becomes 2) and
                        ' throws on text that is not numeric.
                        ACTField.SetValue(Component, CInt(Value))
                    Case MetaDataManager.FieldDataTypes.FLAG
                        ACTField.SetValue(Component, CBool(Value))
                    Case Else
                        ACTField.SetValue(Component, CStr(Value))
                End Select
                ' Without UpdateComponent the value is only set on the component and is not saved
                ' here.
                If UpdateComponent Then
                    Try
                        ' Update is late-bound through Object, so any component that has an Update
                        ' method works.
                        Component.Update()
                    Catch ex As Exception
                        ' Wraps the failure and keeps the original exception as the inner
                        ' exception.
                        Throw New Exception("Could not update component.", ex)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' This will get the value of the given field on the CURRENT form's component.
    ''' </summary>
    ''' <param name="Field">The field that this method should get the value of.</param>
    Public Overridable Function GetValue(ByVal Field As String) As Object
        Dim Component As Object = Nothing
        ' Uses the same view-name rules as SetValue. Views that match none of them return Nothing.
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            Component = MetadataManager.ActUI.ApplicationState.CurrentContact
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            Component = MetadataManager.ActUI.ApplicationState.CurrentCompany
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            Component = MetadataManager.ActUI.ApplicationState.CurrentGroup
        End If

        If Not Component Is Nothing Then
            Return GetValue(Component, Field)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' This will get the value of the given field on the given component.
    ''' </summary>
    ''' <param name="Component">The component that this method should get the value from. Must be Contact, a Company, or a Group Component.</param>
    ''' <param name="Field">The field that this method should get the value from.</param>
    Public Overridable Function GetValue(ByVal Component As Object, ByVal Field As String) As Object
        Return GetValue(Component, "", Field)
    End Function

    Public Overridable Function GetValue(ByVal Component As Object, ByVal CustomTable As String, ByVal Field As String) As Object
        Dim ComponentType As MetaDataManager.EntityTypes
        If Component Is Nothing Then Return Nothing
        If Component.GetType Is GetType(Act.Framework.Contacts.Contact) Then
            ComponentType = MetaDataManager.EntityTypes.Contact
        ElseIf Component.GetType Is GetType(Act.Framework.Companies.Company) Then
            ComponentType = MetaDataManager.EntityTypes.Company
        ElseIf Component.GetType Is GetType(Act.Framework.Groups.Group) Then
            ComponentType = MetaDataManager.EntityTypes.Group
        ElseIf Component.GetType Is GetType(Act.Framework.CustomEntities.CustomSubEntity) Then
            ComponentType = MetaDataManager.EntityTypes.CustomEntity
            ' Here the result is an empty string, not Nothing as when there is no component.
            If CustomTable = "" Then
                Return ""
            End If
        End If

        If Not Component Is Nothing Then
            Dim ACTField As Field
            If ComponentType = MetaDataManager.EntityTypes.CustomEntity Then
                ACTField = MetadataManager.CTM.CustomTable(CustomTable).GetField(Field)
            Else
                ACTField = MetadataManager.ATM(ComponentType).GetField(Field)
            End If
            Return ACTField.GetValue(Component)

        Else
            Return Nothing
        End If

    End Function

    Public Overridable ReadOnly Property CurrentContact() As Act.Framework.Contacts.Contact
        Get
            Return MetadataManager.ActUI.ApplicationState.CurrentContact
        End Get
    End Property

    Public Overridable ReadOnly Property CurrentCompany() As Act.Framework.Companies.Company
        Get
            Return MetadataManager.ActUI.ApplicationState.CurrentCompany
        End Get
    End Property

    Public Overridable ReadOnly Property CurrentGroup() As Act.Framework.Groups.Group
        Get
            Return MetadataManager.ActUI.ApplicationState.CurrentGroup
        End Get
    End Property

    Public Overridable Function SendEmailViaOutlook(ByVal ToEmail As String, ByVal Subject As String, ByVal Message As String) As Boolean
        Return Globals.SendEmailViaOutlook(ToEmail, Subject, Message, 0)
    End Function

    ''' <summary>
    ''' Empty on purpose: scripts override this or CheckboxChanged to react to a field exit.
    ''' </summary>
    Public Overridable Sub FieldChanged(ByVal ACTControl As BasePickListControl, ByVal SubControl As Control, ByVal FieldDescriptor As DBFieldDescriptor)

    End Sub
    Public Overridable Sub CheckboxChanged(ByVal ACTControl As ActCheckBox, ByVal SubControl As Control, ByVal FieldDescriptor As DBFieldDescriptor)

    End Sub
End Class
