' Dialog base class whose overridable SetComponent receives an IDataComponent; default does
' nothing.
Imports System.Windows.Forms

Public Class BaseComponentProperties
    Inherits BaseDialog

    Public Overridable Sub SetComponent(ByVal Component As IDataComponent)
    End Sub 'SetComponent

End Class
