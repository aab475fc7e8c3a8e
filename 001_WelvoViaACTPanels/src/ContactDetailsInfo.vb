' Places the ACT! contact detail view in a dashboard panel as a component that supplies no data of
' its own. It is allowed only when the ACT! user interface is available, and it returns no field
' lists or date field.
Imports Act.Framework.Contacts
Imports WelvoVia

Public Class ContactDetailsInfo
    Inherits ACTEntityComponent

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Contact Details"
        End Get
    End Property

    Public Overrides ReadOnly Property Description() As String
        Get
            Return "This will display the Contact Details view within your dashboard panel."
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayGroup() As String
        Get
            Return "Contact"
        End Get
    End Property

    Public Overrides ReadOnly Property ComponentType() As Globals.ComponentTypes
        Get
            Return Globals.ComponentTypes.ContactDetails
        End Get
    End Property

    Public Overrides ReadOnly Property IsAllowed() As Boolean
        Get
            Return Globals.IsVersionAllowed AndAlso Not (Globals.ACTUI Is Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Always Nothing, and the setter discards whatever is assigned, so no collection can be cached
    ''' here.
    ''' </summary>
    Public Overrides Property Components() As System.Collections.ICollection
        Get
            Return Nothing
        End Get
        Set(ByVal Value As System.Collections.ICollection)
        End Set
    End Property

    Public Overrides ReadOnly Property DateField() As ACTField
        Get
            Return Nothing
        End Get
    End Property
End Class
