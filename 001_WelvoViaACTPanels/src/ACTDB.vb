' Exposes an ACT command loader and a command processor that the framework keeps non-public. Both
' are obtained once through reflection when the class's shared fields are initialised.
Imports Act.Data

Public Class ACTDB

    ''' <summary>
    ''' Shared initialisers run on first use of ACTDB, so Globals.ACTApp must already be set.
    ''' Otherwise initialisation throws and the type stays unusable.
    ''' </summary>
    Private Shared propCL As Reflection.PropertyInfo = Globals.ACTApp.SessionManager.GetType().GetProperty("CommandLoader",
        Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.GetProperty)

    Private Shared cl As CommandLoader = DirectCast(propCL.GetValue(Globals.ACTApp.SessionManager, New Object() {}), CommandLoader)

    ''' <summary>
    ''' CreateInstance with no member name calls the parameterless constructor, including a
    ''' non-public one.
    ''' </summary>
    Private Shared cp As CommandProcessor = _
        DirectCast(GetType(CommandProcessor).InvokeMember( _
            Nothing, _
            System.Reflection.BindingFlags.CreateInstance Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or _
            System.Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly, _
            Nothing, _
            Nothing, _
            Nothing), CommandProcessor)

    Public Shared ReadOnly Property CommandProcessor As CommandProcessor
        Get
            Return cp
        End Get
    End Property

    Public Shared ReadOnly Property CommandLoader As CommandLoader
        Get
            Return cl
        End Get
    End Property
End Class
