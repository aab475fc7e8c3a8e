' Supplies the fixed name, description, display group and component type of a calendar panel
' component to the ACTEntityComponent base, and reports no sub-components and no date field.
Imports Act.WelvoVia
Imports System.Windows.Forms
Imports Act.WelvoVia.Framework
Imports Act.Framework.UserInterface
Imports Act.WelvoVia.Framework.Designer
Imports Act.WelvoVia.Framework.UserInterface
Imports Act.WelvoVia.UserInterface

Public Class ACTCalendarInfo
    Inherits ACTEntityComponent

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "ACT! Calendar"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "This will display the ACT! Calendar in your dashboard panel."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Activity"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.ACTCalendar
        End Get
    End Property

    ''' <summary>
    ''' Available only when the version check passes and a UI object is present; AndAlso skips the
    ''' UI check when the version is not allowed.
    ''' </summary>
    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            Return Globals.IsVersionAllowed AndAlso Globals.ACTUI IsNot Nothing
        End Get
    End Property

    ''' <summary>
    ''' Always yields Nothing and discards any assigned collection, so callers must handle a null
    ''' collection.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            Return Nothing
        End Get
        Set(ByVal value As System.Collections.ICollection)
            'Do Nothing...
        End Set
    End Property

    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            Return Nothing
        End Get
    End Property
End Class
