Imports System
Imports System.ComponentModel
Imports Infragistics.Win.UltraWinGrid
Imports Act.Framework
Imports Act.Framework.ComponentModel
Imports Act.Framework.MutableEntities
Imports Act.Framework.CustomEntities
Imports Act.Shared.Collections
Imports System.Security.Cryptography
Imports System.IO
Imports System.Text

' encryption routines
Public Class Encryption

    'vstrTextToBeEncrypted = Text to be encrypted
    'vstrEncryptionKey = Password Key
    Public Shared Function Encrypt(ByVal vstrTextToBeEncrypted As String, _
                                  ByVal vstrEncryptionKey As String) As String

        ' Encrypts with RijndaelManaged in its default mode and padding, using a 32-byte key
        ' derived from vstrEncryptionKey and the fixed 16-byte IV below, and returns Base64 text.
        ' Decrypt can reverse it only with the same key, because both functions derive the key
        ' bytes the same way. Any failure ends in an empty string rather than an exception.
        Dim bytValue() As Byte
        Dim bytKey() As Byte = Nothing
        Dim bytEncoded() As Byte
        ' The same 16 bytes appear in Decrypt, matching RijndaelManaged's default 128-bit block
        ' size. Changing either copy alone makes earlier ciphertext undecryptable.
        Dim bytIV() As Byte = {121, 241, 10, 1, 132, 74, 11, 39, 255, 91, 45, 78, 14, 211, 22, 62}
        Dim intLength As Integer
        Dim intRemaining As Integer
        Dim objMemoryStream As MemoryStream
        Dim objCryptoStream As CryptoStream
        Dim objRijndaelManaged As RijndaelManaged

        'Trap error
        Try

            objMemoryStream = New MemoryStream
            'Strip any null characters from string
            vstrTextToBeEncrypted = StripNullCharacters(vstrTextToBeEncrypted)

            ' ASCII encoding gives one byte per character and replaces any character above 127
            ' with '?', so such characters do not survive a round trip.
            bytValue = System.Text.Encoding.ASCII.GetBytes(vstrTextToBeEncrypted.ToCharArray)

            'Get the length of the key
            intLength = Len(vstrEncryptionKey)
            'If less than 32, pad out to 32 characters
            If intLength >= 32 Then
                ' Keys of 32 characters or more keep only their first 32, so two keys that differ
                ' only after character 32 encrypt identically.
                vstrEncryptionKey = Strings.Left(vstrEncryptionKey, 32)
            Else
                ' Shorter keys are padded with 'X'. For example, "abc" has length 3, gets 29 X
                ' characters and becomes 32 characters, which ASCII turns into a 32-byte (256-bit)
                ' Rijndael key.
                intLength = Len(vstrEncryptionKey)
                intRemaining = 32 - intLength
                vstrEncryptionKey = vstrEncryptionKey & StrDup(intRemaining, "X")
            End If
            'Convert variable length key to a fixed length byte array
            bytEncoded = System.Text.Encoding.ASCII.GetBytes(vstrEncryptionKey.ToCharArray)
            'Set up encryption objects
            objRijndaelManaged = New RijndaelManaged

            Try

                ' Write mode pushes the plaintext through the encryptor into objMemoryStream.
                objCryptoStream = New CryptoStream(objMemoryStream, _
                    objRijndaelManaged.CreateEncryptor(bytEncoded, bytIV), _
                    CryptoStreamMode.Write)
                objCryptoStream.Write(bytValue, 0, bytValue.Length)

                ' FlushFinalBlock must run before ToArray, because it pads and encrypts the last
                ' partial block. Ciphertext length is the plaintext length rounded up to the next
                ' multiple of 16: 5 bytes give 16, and 16 bytes give 32.
                objCryptoStream.FlushFinalBlock()

                ' bytKey holds the ciphertext and stays Nothing if any step in this inner Try
                ' throws. The Catch below swallows that error, ToBase64String(Nothing) then throws
                ' ArgumentNullException, and the outer Catch returns "".
                bytKey = objMemoryStream.ToArray
                objMemoryStream.Close()
                objCryptoStream.Close()

            Catch
            End Try

            ' Return encrypted string
            Encrypt = Convert.ToBase64String(bytKey)

        Catch

            ' Every failure path ends here, so callers see an empty string instead of an
            ' exception.
            Encrypt = ""

        End Try

    End Function


    ''' <summary>Encrypts the locked metadata: the same cipher as Encrypt.</summary>
    Public Shared Function EncryptUnicode(ByVal vstrTextToBeEncrypted As String, ByVal vstrEncryptionKey As String) As String
        ' Delegates unchanged, so its output equals Encrypt's for the same inputs and the text is
        ' still ASCII-encoded. Decrypt reverses either one.
        Return Encrypt(vstrTextToBeEncrypted, vstrEncryptionKey)
    End Function

    ''' <summary>
    ''' Reverses Encrypt. It decodes the Base64 input, derives the key from vstrDecryptionKey with
    ''' the same truncate-or-pad-with-X rule, decrypts with the shared IV and returns ASCII text, or
    ''' "" when an outer step fails.
    ''' </summary>
    Public Shared Function Decrypt(ByVal vstrStringToBeDecrypted As String, _
                            ByVal vstrDecryptionKey As String) As String

        Dim bytDataToBeDecrypted() As Byte
        Dim bytTemp() As Byte
        Dim bytIV() As Byte = {121, 241, 10, 1, 132, 74, 11, 39, 255, 91, 45, 78, 14, 211, 22, 62}
        Dim bytDecryptionKey() As Byte
        Dim intLength As Integer
        Dim intRemaining As Integer
        Dim objMemoryStream As MemoryStream
        Dim objCryptoStream As CryptoStream
        Dim objRijndaelManaged As RijndaelManaged
        Dim strReturnString As String = String.Empty
        Dim e As Exception

        'Trap error
        Try

            'Set up the encryption objects
            objRijndaelManaged = New RijndaelManaged

            ' FromBase64String throws FormatException on malformed text and ArgumentNullException
            ' on Nothing, and the outer Catch turns both into "".
            bytDataToBeDecrypted = Convert.FromBase64String(vstrStringToBeDecrypted)
            intLength = Len(vstrDecryptionKey)

            'If less than 32 pad out to 32 characters
            If intLength >= 32 Then
                ' This key rule must stay identical to Encrypt's; for example, "abc" becomes "abc"
                ' plus 29 X characters in both.
                vstrDecryptionKey = Strings.Left(vstrDecryptionKey, 32)
            Else
                intLength = Len(vstrDecryptionKey)
                intRemaining = 32 - intLength
                vstrDecryptionKey = vstrDecryptionKey & StrDup(intRemaining, "X")
            End If
            bytDecryptionKey = System.Text.Encoding.ASCII.GetBytes(vstrDecryptionKey.ToCharArray)

            ' ReDim takes an upper bound, so bytTemp gets Length + 1 zeroed elements, e.g. 17 for
            ' a 16-byte ciphertext. Plaintext is never longer than the ciphertext, so it fits and
            ' the unfilled tail stays zero.
            ReDim bytTemp(bytDataToBeDecrypted.Length)
            objMemoryStream = New MemoryStream(bytDataToBeDecrypted)

            ' If decryption throws, for instance on invalid padding, the exception is caught here.
            ' Whatever bytTemp holds at that point is still decoded and returned below.
            Try

                objCryptoStream = New CryptoStream(objMemoryStream, _
                    objRijndaelManaged.CreateDecryptor(bytDecryptionKey, bytIV), _
                    CryptoStreamMode.Read)
                ' The count returned by Read is not kept. The text's end is marked only by the
                ' zero bytes that StripNullCharacters receives afterwards.
                objCryptoStream.Read(bytTemp, 0, bytTemp.Length)

                objMemoryStream.Close()
                objCryptoStream.Close()


            Catch e

            End Try

            ' Return the decrypted string
            Decrypt = StripNullCharacters(System.Text.Encoding.ASCII.GetString(bytTemp))

        Catch

            Decrypt = ""

        End Try

    End Function

    ''' <summary>
    ''' With no null character in the input, the first InStr returns 0, the loop ends at once and
    ''' the input comes back unchanged. A Nothing input also comes back as Nothing, since InStr
    ''' returns 0 for it.
    ''' </summary>
    Public Shared Function StripNullCharacters(ByVal vstrStringWithNulls As String) As String

        Dim intPosition As Integer
        Dim strStringWithOutNulls As String

        ' InStr is 1-based, so starting at 1 searches from the first character.
        intPosition = 1
        ' Temp string for return value
        strStringWithOutNulls = vstrStringWithNulls

        Do While intPosition > 0
            intPosition = InStr(intPosition, vstrStringWithNulls, vbNullChar)

            If intPosition > 0 Then
                ' Left$ keeps the characters before the null and Right$ those after it. For "ab"
                ' followed by two nulls, the first pass gives "ab" plus one null; the second pass
                ' finds position 3 again and gives "ab".
                strStringWithOutNulls = Left$(strStringWithOutNulls, _
                   intPosition - 1) & _
                    Right$(strStringWithOutNulls, _
                    Len(strStringWithOutNulls) _
                    - intPosition)
            End If

            ' Leaves the loop once the search position passes the end of the shortened string; in
            ' the trace above, 3 > 2 ends it.
            If intPosition > strStringWithOutNulls.Length Then
                Exit Do
            End If

        Loop

        StripNullCharacters = strStringWithOutNulls

    End Function


End Class
''' <summary>
''' Declares no constructor, so only the implicit parameterless one exists. Exception's message
''' constructors are not inherited, so instances carry the default message.
''' </summary>
Public Class FeatureNotAvailableException
    Inherits Exception
End Class

''' <summary>
''' Wraps a DBFieldDescriptor so it can be handed out as a standard PropertyDescriptor. The base is
''' named after the wrapped field with an empty attribute array, and every override below forwards
''' to the wrapped descriptor.
''' </summary>
Public Class ACTFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal FieldDescriptor As DBFieldDescriptor)
        ' FieldDescriptor.Name is read here, so a Nothing argument throws NullReferenceException
        ' before _FieldDescriptor is set.
        MyBase.New(FieldDescriptor.Name, New Attribute() {})
        _FieldDescriptor = FieldDescriptor
    End Sub

    Private _FieldDescriptor As DBFieldDescriptor
    Public ReadOnly Property FieldDescriptor() As DBFieldDescriptor
        Get
            Return _FieldDescriptor
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return FieldDescriptor.DisplayName
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return FieldDescriptor.CanResetValue(component)
    End Function


    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return FieldDescriptor.ComponentType
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return FieldDescriptor.GetValue(component)
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return FieldDescriptor.IsReadOnly
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return FieldDescriptor.PropertyType
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)
        FieldDescriptor.ResetValue(component)
    End Sub


    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        FieldDescriptor.SetValue(component, value)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return FieldDescriptor.ShouldSerializeValue(component)
    End Function

    ''' <summary>
    ''' Returning DisplayName makes lists and combo boxes that call ToString show the friendly field
    ''' name instead of the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DisplayName
    End Function

End Class

''' <summary>
''' Shows the contacts linked to a CustomSubEntity as one comma-separated string. The name argument
''' is ignored, and the descriptor is always named CustomContactFD.
''' </summary>
Public Class CustomEntityContactFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal name As String, Optional ByVal attr() As Attribute = Nothing)
        MyBase.New("CustomContactFD", attr)
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return "Contact"
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        ' ComponentType reports MutableEntity, but GetValue and SetValue need a CustomSubEntity.
        ' Any other component makes DirectCast throw InvalidCastException.
        Dim csr As CustomSubEntity = DirectCast(component, CustomSubEntity)
        Dim contacts As Act.Framework.Contacts.ContactList = csr.GetContacts(Nothing)

        ' The Count check guarantees at least one ", " was appended, so the Substring below never
        ' gets a negative length. An empty or missing list shows "(none)".
        If Not contacts Is Nothing AndAlso contacts.Count > 0 Then

            Dim temp As String = ""
            For Each c As Act.Framework.Contacts.Contact In contacts
                temp = temp & c.FullName & ", "
            Next

            ' Removes the trailing ", ". Contacts named A and B give "A, B, " (6 characters),
            ' which is cut to its first 4: "A, B".
            temp = temp.Substring(0, temp.Length - 2)

            Return temp

        Else
            Return "(none)"
        End If

    End Function

    ''' <summary>
    ''' Reports editable, unlike the company and group descriptors, which return True.
    ''' </summary>
    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        Dim csr As CustomSubEntity = DirectCast(component, CustomSubEntity)

        ' Only a value whose type passes this IsAssignableFrom test against ContactList is
        ' applied. A String typed into the cell does not pass, so text edits are ignored without
        ' error.
        If Not value Is Nothing AndAlso value.GetType.IsAssignableFrom(GetType(Act.Framework.Contacts.ContactList)) Then
            csr.SetContacts(DirectCast(value, Act.Framework.Contacts.ContactList))
        End If

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Joins linked company names the same way as the contact descriptor, under the fixed name
''' CustomCompanyFD. It is read-only, and SetValue does nothing.
''' </summary>
Public Class CustomEntityCompanyFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal name As String, Optional ByVal attr() As Attribute = Nothing)
        MyBase.New("CustomCompanyFD", attr)
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return "Company"
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Dim csr As CustomSubEntity = DirectCast(component, CustomSubEntity)
        Dim companies As Act.Framework.Companies.CompanyList = csr.GetCompanies(Nothing)

        If Not companies Is Nothing AndAlso companies.Count > 0 Then

            Dim temp As String = ""
            For Each c As Act.Framework.Companies.Company In companies
                temp = temp & c.Name & ", "
            Next

            ' Same trim as for contacts: companies named A and B give "A, B".
            temp = temp.Substring(0, temp.Length - 2)

            Return temp
        Else
            Return "(none)"
        End If
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Always shows "(none)". GetValue never reads the component and SetValue does nothing, even though
''' IsReadOnly returns False.
''' </summary>
Public Class CustomEntityOpportunityFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal name As String, Optional ByVal attr() As Attribute = Nothing)
        MyBase.New("CustomOpportunityFD", attr)
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return "Opportunity"
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Return "(none)"
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Joins linked group names by Name into one read-only string, under the fixed name CustomGroupFD,
''' with "(none)" for an empty or missing list.
''' </summary>
Public Class CustomEntityGroupFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal name As String, Optional ByVal attr() As Attribute = Nothing)
        MyBase.New("CustomGroupFD", attr)
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return "Group"
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        Dim csr As CustomSubEntity = DirectCast(component, CustomSubEntity)
        Dim groups As Act.Framework.Groups.GroupList = csr.GetGroups(Nothing)

        If Not groups Is Nothing AndAlso groups.Count > 0 Then

            Dim temp As String = ""
            For Each g As Act.Framework.Groups.Group In groups
                temp = temp & g.Name & ", "
            Next

            temp = temp.Substring(0, temp.Length - 2)

            Return temp
        Else
            Return "(none)"
        End If
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Shows the entity's ID as read-only text under the fixed name RecordID; the name argument is
''' ignored.
''' </summary>
Public Class IDFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal name As String, Optional ByVal attr() As Attribute = Nothing)
        MyBase.New("RecordID", attr)
    End Sub

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            Return "ID"
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        ' CType throws InvalidCastException unless the component is a MutableEntity; the text is
        ' whatever the ID's ToString produces.
        Return CType(component, MutableEntity).ID.ToString
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Shows a lookup field as text. It reads the stored link ID and, when the Field has a
''' LookupTableDisplayField, fetches the linked record and shows that field's value; otherwise it
''' shows a placeholder. Field must be set before GetValue or SetValue runs, or they throw
''' NullReferenceException; only DisplayName tolerates Nothing.
''' </summary>
Public Class CustomEntityLookupFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal name As String, ByVal attr() As Attribute)
        MyBase.New("CustomLookupFD", attr)
    End Sub

    Private _Field As Field
    Public Property Field() As Field
        Get
            Return _Field
        End Get
        Set(ByVal Value As Field)
            _Field = Value
        End Set
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function


    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If Not Field Is Nothing Then
                Return Field.DisplayName
            Else
                Return ""
            End If
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object

        ' Picks between showing the linked record's display value and showing only a placeholder.
        If Not Field.LookupTableDisplayField Is Nothing Then

            'Cast component to Mutable Entity
            Dim e As MutableEntity = DirectCast(component, MutableEntity)

            'Get the ID of the linked record
            Dim o As String = Field.FieldDescriptor.GetValue(e)

            ' Comparing a String to Nothing with = is also True for "", so both a missing and an
            ' empty link ID return "".
            If o = Nothing Then
                Return ""
            End If

            'Get the related line item as entity
            Dim r As Object = Field(o)

            ' Indexing Field with the ID yields the related record. When that comes back Nothing,
            ' the cell stays blank.
            If r Is Nothing Then
                Return ""
            End If

            'Cast related record as act entity and get the first linked data field value
            Dim v As Object = Field.LookupTableDisplayField.GetValue(r)

            'Handle Null case
            If Not v Is Nothing AndAlso Not v.ToString = "" Then
                ' Date and Time values use the current culture's short date or short time pattern.
                ' Other types are returned as they are, so the result need not be a String
                ' although PropertyType says String.
                Select Case Field.LookupTableDisplayField.ACTFieldType
                    Case MetaDataManager.FieldDataTypes.Date
                        'Convert to string
                        Dim cv As Date = CType(v, Date)
                        Return cv.ToShortDateString

                    Case MetaDataManager.FieldDataTypes.Time
                        'Convert to string
                        Dim cv As Date = CType(v, Date)
                        Return cv.ToShortTimeString

                    Case Else
                        Return v
                End Select
            Else
                ' A linked record whose display value is Nothing or empty still gets a
                ' placeholder; a field displayed as Vendor shows "(Linked Vendor)".
                Return "(Linked " & Field.DisplayName & ")"
            End If

        Else

            ' Without a display field only the presence of a link ID is shown, again returning ""
            ' for a Nothing or empty ID.
            Dim linkedID As String = Field.FieldDescriptor.GetValue(component)
            If linkedID = Nothing Then
                Return ""
            Else
                Return "(Linked " & Field.DisplayName & ")"
            End If

        End If

    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)

        ' The value goes unchanged into the underlying link field, so callers must pass what that
        ' field stores, not the text GetValue produced.
        Field.FieldDescriptor.SetValue(component, value)

    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function
End Class

''' <summary>
''' Shows a field of a CustomSubEntity's parent record, reached through Relationship, as a column of
''' the sub-entity. Set Relationship before Field, because the Field setter renames the descriptor
''' using the relationship present at that moment.
''' </summary>
Public Class RelatedEntityFieldDescriptor
    Inherits PropertyDescriptor

    Sub New(ByVal name As String, ByVal attr() As Attribute)
        MyBase.New("CustomRelatedEntityFD", attr)
    End Sub

    Private _Field As Field
    Public Property Field() As Field
        Get
            Return _Field
        End Get
        Set(ByVal Value As Field)
            _Field = Value

            ' With relationship "Parent" and a field displayed as "City", fieldDisplayName becomes
            ' "Parent.City"; without a relationship it is just "City".
            Dim fieldName As String
            Dim fieldDisplayName As String
            If Not Me.Relationship Is Nothing Then
                fieldName = Me.Relationship.RelationshipName & "." & Value.Name
                fieldDisplayName = Me.Relationship.RelationshipName & "." & Value.DisplayName
            Else
                fieldName = Value.Name
                fieldDisplayName = Value.DisplayName
            End If

            ' For this class, Me.GetType.BaseType.BaseType is MemberDescriptor, whose private name
            ' field is overwritten by reflection because Name is otherwise fixed at construction
            ' as CustomRelatedEntityFD. If the running framework has no such field, GetField
            ' returns Nothing and the next line throws NullReferenceException.
            Dim bf As System.Reflection.FieldInfo = Me.GetType.BaseType.BaseType.GetField("name", System.Reflection.BindingFlags.IgnoreCase Or _
            System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
            bf.SetValue(Me, fieldDisplayName)

            ' displayName gets the same prefixed text. The DisplayName override still returns the
            ' unprefixed Field.DisplayName, so the prefix appears through Name rather than
            ' DisplayName.
            bf = Me.GetType.BaseType.BaseType.GetField("displayname", System.Reflection.BindingFlags.IgnoreCase Or _
            System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
            bf.SetValue(Me, fieldDisplayName)

            ' nameHash is the hash MemberDescriptor keeps for its name; setting it keeps it in
            ' step with the renamed descriptor.
            bf = Me.GetType.BaseType.BaseType.GetField("nameHash", System.Reflection.BindingFlags.IgnoreCase Or _
            System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
            bf.SetValue(Me, fieldDisplayName.GetHashCode)

        End Set
    End Property

    Private _Relationship As Relationship
    Public Property Relationship() As Relationship
        Get
            Return _Relationship
        End Get
        Set(ByVal Value As Relationship)
            _Relationship = Value
        End Set
    End Property

    Private _ParentRecord As MutableEntity
    Public ReadOnly Property ParentRecord() As MutableEntity
        Get
            Return _ParentRecord
        End Get
    End Property

    Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property ComponentType() As System.Type
        Get
            Return GetType(MutableEntity)
        End Get
    End Property

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            If Not Field Is Nothing Then
                Return Field.DisplayName
            Else
                Return ""
            End If
        End Get
    End Property

    Public Overrides Function GetValue(ByVal component As Object) As Object
        ' Needs both Relationship and Field set. The parent record is looked up again on every
        ' read, and Field.GetValue reads the value from it.
        Dim parent As Object = Me.Relationship.GetParentRecord(DirectCast(component, CustomSubEntity))
        Return Me.Field.GetValue(parent)
    End Function

    Public Overrides ReadOnly Property IsReadOnly() As Boolean
        Get
            Return False
        End Get
    End Property

    Public Overrides ReadOnly Property PropertyType() As System.Type
        Get
            Return GetType(String)
        End Get
    End Property

    Public Overrides Sub ResetValue(ByVal component As Object)

    End Sub

    Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
        ' The parent is resolved again and cached, so ParentRecord reports the record touched by
        ' the most recent SetValue and stays Nothing until one runs.
        _ParentRecord = DirectCast(Me.Relationship.GetParentRecord(DirectCast(component, CustomSubEntity)), MutableEntity)
        Me.Field.FieldDescriptor.SetValue(ParentRecord, value)
    End Sub

    Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
        Return False
    End Function

    Public Overrides Function ToString() As String
        ' A parent table named Orders and a field displayed as City give "Orders-City".
        Return Me.Relationship.ParentTableName & "-" & Me.DisplayName
    End Function


End Class
