''' <summary>
''' Carries contact details as public string fields; ActivationHelper passes one to the activation
''' dialog.
''' </summary>
Public Class ContactInfo
    Public Company, Name, Address1, Address2, City, State, Zip, Phone, Email As String
End Class
