' Stand-in for four ACT! types the Designer names only to find their assemblies (the references of
' the scripts it compiles): in the stand-in all of them are in Act.Framework.dll.
Namespace Act.Shared.Collections
    ''' <summary>A list of records (not used by the stand-in beyond its assembly).</summary>
    Public Class DataList
        Inherits List(Of Object)
    End Class
End Namespace

Namespace Act.Shared.ComponentModel
    ''' <summary>Shows a Boolean as Yes or No.</summary>
    Public Class YesNoConverter
        Inherits System.ComponentModel.BooleanConverter

        Public Overrides Function ConvertTo(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
            If destinationType Is GetType(String) AndAlso TypeOf value Is Boolean Then Return If(CBool(value), "Yes", "No")
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End Function
    End Class
End Namespace

Namespace Act.Framework.ComponentModel.Core
    ''' <summary>A custom table's records as a component (not used by the stand-in beyond its assembly).</summary>
    Public Class CustomEntityListComponent
        Inherits System.ComponentModel.Component
    End Class
End Namespace

Namespace Act.UI.GroupCompanyPicker
    ''' <summary>ACT!'s group and company picker (the Designer shows SelectGroupCompanyDialog).</summary>
    Public Class GroupCompanyPickerDialog
        Inherits Form
    End Class
End Namespace
