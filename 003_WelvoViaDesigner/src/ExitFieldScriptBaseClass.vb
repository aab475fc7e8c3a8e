Imports System.ComponentModel
Imports ACT.UI.Pick_Lists
Imports ACT.Framework.ComponentModel
Imports ACT.Framework.Companies
Imports ACT.Framework.Groups
Imports ACT.Shared.Windows.Forms
Imports ACT.UI.Groups
Imports ACT.UI.Contacts.Views
Imports ACT.UI.Companies
Imports ACT.UI

Public Class ExitFieldScriptBaseClass : Implements IExitFieldScript

    Public ACTFwk As Act.Framework.ActFramework
    Public ACTUI As Act.UI.ActApplication
    Public MetadataManager As MetaDataManager
    Private _Version As String = "1.0"

#Region " Constructor "
    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As MetaDataManager)
        Me.ACTFwk = ACTFwk
        Me.ACTUI = ACTUI
        Me.MetadataManager = MetadataManager
    End Sub
#End Region

#Region " IScript Implementation "
    Public Sub Run(ByVal e As ExitFieldScriptRunEventArgs) Implements IExitFieldScript.Run

        If e.Args(1).GetType().IsSubclassOf(GetType(CheckBox)) Then
            CheckboxChanged(e.Args(1), e.Args(0), e.Args(2))
        Else
            FieldChanged(e.Args(1), e.Args(0), e.Args(2))
        End If
    End Sub

    Public ReadOnly Property Version() As String
        Get
            Return _Version
        End Get
    End Property
#End Region

#Region " ACT! Connectivity "
    ''' <summary>
    ''' Sets the value of the specified field on the current screen's Entity/Component
    ''' </summary>
    ''' <param name="Field">The field you want to set (not the control)</param>
    ''' <param name="Value">The value to set the field to</param>
    ''' <remarks>Only works on standard and custom fields.</remarks>
    Public Overridable Sub SetValue(ByVal Field As String, ByVal Value As Object)
        Dim oComponent As Object = Nothing
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            oComponent = MetadataManager.ActUI.ApplicationState.CurrentContact
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            oComponent = MetadataManager.ActUI.ApplicationState.CurrentCompany
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            oComponent = MetadataManager.ActUI.ApplicationState.CurrentGroup
        End If

        If Not oComponent Is Nothing Then
            SetValue(oComponent, Field, Value)
        End If
    End Sub
    ''' <summary>
    ''' Sets the value of a given field on a given Entity/Component
    ''' </summary>
    ''' <param name="Component">The component to set the field on.</param>
    ''' <param name="Field">The field you want to set (not the control)</param>
    ''' <param name="Value">The value to set the field to</param>
    ''' <remarks>Only works on standard and custom fields.</remarks>
    Public Overridable Sub SetValue(ByVal Component As Object, ByVal Field As String, ByVal Value As Object, Optional ByVal UpdateComponent As Boolean = False)
        SetValue(Component, "", Field, Value, UpdateComponent)
    End Sub
    ''' <summary>
    ''' Sets the value of a given field on a given Entity/Component
    ''' </summary>
    ''' <param name="Component">The component to set the field on.</param>
    ''' <param name="Field">The field you want to set (not the control)</param>
    ''' <param name="Value">The value to set the field to</param>
    ''' <remarks>Only works on standard and custom fields.</remarks>
    Public Overridable Sub SetValue(ByVal Component As Object, ByVal CustomTable As String, ByVal Field As String, ByVal Value As Object, Optional ByVal UpdateComponent As Boolean = False)
        Dim ComponentType As MetaDataManager.EntityTypes
        If Component Is Nothing Then Exit Sub
        If Component.GetType() Is GetType(Act.Framework.Contacts.Contact) Then
            ComponentType = MetaDataManager.EntityTypes.Contact
        ElseIf Component.GetType() Is GetType(Act.Framework.Companies.Company) Then
            ComponentType = MetaDataManager.EntityTypes.Company
        ElseIf Component.GetType() Is GetType(Act.Framework.Groups.Group) Then
            ComponentType = MetaDataManager.EntityTypes.Group
        ElseIf Component.GetType() Is GetType(Act.Framework.CustomEntities.CustomSubEntity) Then
            ComponentType = MetaDataManager.EntityTypes.CustomEntity
            If CustomTable = "" Then Exit Sub
        End If

        If Component IsNot Nothing Then
            Dim fld As Field
            If ComponentType = MetaDataManager.EntityTypes.CustomEntity Then
                fld = MetadataManager.CTM.CustomTable(CustomTable).GetField(Field)
            Else
                fld = MetadataManager.ATM(ComponentType).GetField(Field)
            End If

            If Not fld Is Nothing Then
                Select Case fld.ACTFieldType
                    Case MetaDataManager.FieldDataTypes.Decimal, MetaDataManager.FieldDataTypes.Currency
                        fld.SetValue(Component, CDec(Value))
                    Case MetaDataManager.FieldDataTypes.Date, MetaDataManager.FieldDataTypes.DateTime, MetaDataManager.FieldDataTypes.Time
                        Dim dt As Date
                        If Date.TryParse(Value, dt) Then
                            fld.SetValue(Component, dt)
                        End If
                    Case MetaDataManager.FieldDataTypes.Number
                        fld.SetValue(Component, CInt(Value))
                    Case MetaDataManager.FieldDataTypes.YesNo
                        fld.SetValue(Component, CBool(Value))
                    Case Else
                        fld.SetValue(Component, CStr(Value))
                End Select
                If UpdateComponent Then
                    Try
                        Component.Update()
                    Catch ex As Exception
                        Throw New Exception("Could not update component.", ex)
                    End Try
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gets the value of the specified field on the current screen's Entity/Component
    ''' </summary>
    ''' <param name="Field">The field you want to get the value of (not the control)</param>
    ''' <remarks>Only works on standard and custom fields.</remarks>
    Public Overridable Function GetValue(ByVal Field As String) As Object
        Dim oComponent As Object = Nothing
        If LCase(MetadataManager.ActUI.CurrentViewName).Contains("contact") Then
            oComponent = MetadataManager.ActUI.ApplicationState.CurrentContact
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("company") Then
            oComponent = MetadataManager.ActUI.ApplicationState.CurrentCompany
        ElseIf LCase(MetadataManager.ActUI.CurrentViewName).Contains("group") Then
            oComponent = MetadataManager.ActUI.ApplicationState.CurrentGroup
        End If

        If Not oComponent Is Nothing Then
            Return GetValue(oComponent, Field)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Gets the value of a given field on a given Entity/Component
    ''' </summary>
    ''' <param name="Component">The component to get the field from.</param>
    ''' <param name="Field">The field you want to get the value of (not the control)</param>
    ''' <remarks>Only works on standard and custom fields.</remarks>
    Public Overridable Function GetValue(ByVal Component As Object, ByVal Field As String) As Object
        Return GetValue(Component, "", Field)
    End Function
    ''' <summary>
    ''' Gets the value of a given field on a given Entity/Component
    ''' </summary>
    ''' <param name="Component">The component to get the field from.</param>
    ''' <param name="Field">The field you want to get the value of (not the control)</param>
    ''' <remarks>Only works on standard and custom fields.</remarks>
    Public Overridable Function GetValue(ByVal Component As Object, ByVal CustomTable As String, ByVal Field As String) As Object
        Dim ComponentType As MetaDataManager.EntityTypes
        If Component Is Nothing Then Return Nothing
        If Component.GetType() Is GetType(Act.Framework.Contacts.Contact) Then
            ComponentType = MetaDataManager.EntityTypes.Contact
        ElseIf Component.GetType() Is GetType(Act.Framework.Companies.Company) Then
            ComponentType = MetaDataManager.EntityTypes.Company
        ElseIf Component.GetType() Is GetType(Act.Framework.Groups.Group) Then
            ComponentType = MetaDataManager.EntityTypes.Group
        ElseIf Component.GetType() Is GetType(Act.Framework.CustomEntities.CustomSubEntity) Then
            ComponentType = MetaDataManager.EntityTypes.CustomEntity
            If CustomTable = "" Then Return ""
        End If

        If Component IsNot Nothing Then
            Dim fld As Field
            If ComponentType = MetaDataManager.EntityTypes.CustomEntity Then
                fld = MetadataManager.CTM.CustomTable(CustomTable).GetField(Field)
            Else
                fld = MetadataManager.ATM(ComponentType).GetField(Field)
            End If

            Return fld.GetValue(Component)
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
#End Region

    Public Overridable Sub FieldChanged(ByVal ACTControl As Act.UI.PickList.BasePickListControl, ByVal SubControl As System.Windows.Forms.Control, ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor)

    End Sub

    Public Overridable Sub CheckboxChanged(ByVal ACTControl As Act.Shared.Windows.Forms.ActCheckBox, ByVal SubControl As System.Windows.Forms.Control, ByVal FieldDescriptor As Act.Framework.ComponentModel.DBFieldDescriptor)

    End Sub

End Class


Public Class ScriptRunEventArgs : Inherits EventArgs
    Public Args() As Object

    Public Sub New(ByVal ParamArray Args() As Object)
        Me.Args = Args
    End Sub
End Class

Public Class ExitFieldScriptRunEventArgs : Inherits EventArgs
    Public Args() As Object

    Public Sub New(ByVal ParamArray Args() As Object)
        Me.Args = Args
    End Sub
End Class

Public Class ScriptOnLoadEventArgs : Inherits EventArgs

End Class

Public Class ScriptOnBeforeCloseEventArgs : Inherits EventArgs
    Public _CloseReason As String
    Public Sub New(ByVal CloseReason As String, ByRef Cancel As Boolean)
        Me.Cancel = Cancel
        _CloseReason = CloseReason
    End Sub
    Public Cancel As Boolean
    Public ReadOnly Property CloseReason() As String
        Get
            Return _CloseReason
        End Get
    End Property
End Class

Public Class ScriptOnFieldChangeEventArgs : Inherits EventArgs
    Public Sub New(ByVal Field As Field)
        Me.Field = Field
        Me.Relationship = New Relationship(True)
    End Sub
    Public Sub New(ByVal Relationship As Relationship)
        Me.Relationship = Relationship
        Me.Field = New Field()
    End Sub
    Public Field As Field
    Public Relationship As Relationship
End Class
