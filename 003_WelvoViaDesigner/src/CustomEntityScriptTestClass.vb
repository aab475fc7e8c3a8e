' When a sub-entity form opens with an empty CallId field, this script assigns it a call
' identifier. The identifier is built from the current user's contact record, which holds a
' service prefix and a running counter. The counter is advanced on that same contact, so each new
' record claims the next number.
Imports Act.Framework
Imports Act.UI
Imports Act.Framework.Core
Imports Act.Shared
Imports Act.Framework.Contacts
Imports Act.Framework.Metadata
Imports Act.Framework.Companies


Public Class CustomEntityScriptTestClass
    Inherits CustomEntityScriptBaseClass
    Sub New(ByVal ACTFwk As ActFramework, ByVal ACTUI As ActApplication, ByVal SubEntityForm As SubEntityForm)
        MyBase.New(ACTFwk, ACTUI, SubEntityForm, Nothing)
    End Sub

    Public Overrides Sub OnLoad(ByVal e As ScriptOnLoadEventArgs)


        Dim fieldName As String = "CallId"

        ' This only runs when CallId is empty, so reopening a record that already has an
        ' identifier keeps it and uses up no counter value.
        If String.IsNullOrEmpty(Me.GetValue(fieldName)) = True Then
            Dim currUserContact As Contact = Me.ACTFwk.CurrentUser.Contact

            Dim servicePrefix As String = Me.GetContactFieldValue(currUserContact, "ServicePrefix")

            Dim nextServiceId As String = Me.GetContactFieldValue(currUserContact, "NextServiceId")

            ' If the counter is empty or not numeric, numbering restarts at 100.
            If Not IsNumeric(nextServiceId) Then
                nextServiceId = 100
            End If

            ' The parts are joined with no separator after the year: prefix SV and counter 105
            ' give SV-, then the four-digit year, then 105.
            Dim callId As String = servicePrefix & "-" & Now.Year & nextServiceId

            ' The counter is stored back as its value plus one, so the next form gets the
            ' following number.
            Me.SetContactFieldValue(currUserContact, "NextServiceId", CInt(nextServiceId) + 1)

            Me.SetValue(fieldName) = callId
        End If


    End Sub

    Public Overrides Sub OnFieldChange(ByVal e As ScriptOnFieldChangeEventArgs)

    End Sub

    Public Overrides Sub OnBeforeClose(ByVal e As ScriptOnBeforeCloseEventArgs)

    End Sub

End Class
