''' <summary>
''' Stores owner and product details plus a password in encrypted form. VerifyPassword encrypts the
''' candidate with the shared Key through EncryptPassword and compares the result with Password, so
''' Password must already hold an EncryptPassword result.
''' </summary>
Public Class LockInfo

    Friend Shared Key As String = "ENCRYPTION_KEY_PLACEHOLDER"
    Public Property Company As String
    Public Property Name As String
    Public Property Phone As String
    Public Property Website As String
    Public Property ProductSKU As String
    Public Property ProductVersion As Decimal
    Friend Property IsManuallyUnlocked As Boolean = False

    Public Property Password As String

    Friend Function VerifyPassword(ByVal Value As String) As Boolean
        Return Me.EncryptPassword(Value) = Me.Password
    End Function

    Friend Function EncryptPassword(ByVal Value As String) As String
        Return Encryption.Encrypt(Value, Key)
    End Function

End Class
