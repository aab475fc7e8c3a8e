' Stand-in for the ACT! SDK members that the Designer's web pages (004) call besides those above.
Imports Act.Framework.ComponentModel
Imports Act.Framework.MutableEntities

Namespace Act.Framework.Contacts
    Partial Public Class Contact
        ''' <summary>The name of the contact's company.</summary>
        Public ReadOnly Property Company As String
            Get
                Return CStr(Item("TBL_CONTACT.COMPANYNAME"))
            End Get
        End Property
    End Class
End Namespace

Namespace Act.Framework.Companies
    Partial Public Class CompanyManager
        Public Function GetCompanyFieldDescriptor(ByVal Name As String, ByVal NameType As FieldNameType) As DBFieldDescriptor
            Return GetCompanyFieldDescriptor(Name)
        End Function
    End Class
End Namespace

Namespace Act.Framework.Groups
    Partial Public Class GroupManager
        Public Function GetGroupFieldDescriptor(ByVal Name As String, ByVal NameType As FieldNameType) As DBFieldDescriptor
            Return GetGroupFieldDescriptor(Name)
        End Function
    End Class
End Namespace
