Imports Act.Data
Imports Act.Framework

''' <summary>
''' Exposes the Act! session's CommandLoader and a CommandProcessor instance, both obtained
''' through reflection from the given framework's session.
''' </summary>
Public Class ACTDB
    Private cl As CommandLoader
    Private cp As CommandProcessor

    Public Sub New(ByVal ActFwk As ActFramework)
        Dim propCL As Reflection.PropertyInfo = ActFwk.SessionManager.GetType().GetProperty("CommandLoader",
            Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.GetProperty)
        cl = DirectCast(propCL.GetValue(ActFwk.SessionManager, New Object() {}), CommandLoader)

        ' Created through reflection so that a non-public constructor can be used.
        cp = DirectCast(GetType(CommandProcessor).InvokeMember(
            Nothing,
            System.Reflection.BindingFlags.CreateInstance Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or
            System.Reflection.BindingFlags.Public Or Reflection.BindingFlags.DeclaredOnly,
            Nothing,
            Nothing,
            Nothing), CommandProcessor)
    End Sub

    Public ReadOnly Property CommandProcessor As CommandProcessor
        Get
            Return cp
        End Get
    End Property

    Public ReadOnly Property CommandLoader As CommandLoader
        Get
            Return cl
        End Get
    End Property
End Class
