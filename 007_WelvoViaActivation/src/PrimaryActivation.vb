''' <summary>
''' Holds a product name, a table that maps characters to names, and an activation file path, and
''' hands them to a new ActivationHelper for each check. Callers register codes with AddCode and set
''' the file path before calling VerifyActivation or GetSerialNumber, because each helper is built
''' from the state at call time. CheckActivationBypass turns the helper's yes/no answer into an
''' edition string.
''' </summary>
Public Class PrimaryActivation

    Private ProductName As String
    Private CodeKeys As New Hashtable
    Private _ActivationFilename As String

    Public Sub New(ByVal ProductName As String)
        Me.ProductName = ProductName
    End Sub

    Public Property ActivationFilename() As String
        Set(ByVal value As String)
            _ActivationFilename = value
        End Set
        Get
            Return _ActivationFilename
        End Get
    End Property

    ''' <summary>
    ''' Only the first name given for a code is kept, and a later duplicate is ignored without
    ''' error.
    ''' </summary>
    Public Sub AddCode(ByVal code As Char, ByVal Name As String)
        If Not CodeKeys.ContainsKey(code) Then
            CodeKeys.Add(code, Name)
        End If
    End Sub

    Public Function VerifyActivation(ByVal ShowActivationDialog As Boolean, ByVal ShowMessages As Boolean, ByVal TrialEdition As String, ByVal TrialFilename As String, ByVal ContactInfo As ContactInfo) As String
        ' A fresh helper is made per call, so no helper state carries over between checks.
        Dim helper As New ActivationHelper With {.ProductName = Me.ProductName, .CodeKeys = Me.CodeKeys}
        Return helper.VerifyActivation(ShowActivationDialog, ShowMessages, TrialEdition, TrialFilename, ActivationFilename, ContactInfo)
    End Function

    Public Function CheckActivationBypass(ByVal Edition As String) As String
        Dim helper As New ActivationHelper With {.ProductName = Me.ProductName, .CodeKeys = Me.CodeKeys}
        ' Returns the caller's Edition unchanged on success, and the literal "None" otherwise.
        If helper.VerifyAutoActivation() Then
            Return Edition
        End If
        Return "None"
    End Function

    Public Function GetSerialNumber() As String
        Dim helper As New ActivationHelper With {.ProductName = Me.ProductName, .CodeKeys = Me.CodeKeys}
        ' Here the file is set on the helper, whereas VerifyActivation passes it as an argument.
        helper.ActivationFile = ActivationFilename
        Return helper.GetSerialNumber("")
    End Function

End Class
