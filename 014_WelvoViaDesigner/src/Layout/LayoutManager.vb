Namespace Layout
    ''' <summary>
    ''' Keeps the designer's screens keyed by name; new screens share this manager's
    ''' MetadataManager.
    ''' </summary>
    Public Class LayoutManager

#Region " Constructors "

        Public Sub New(ByVal MetadataManager As MetadataManager)
            _MetadataManager = MetadataManager
        End Sub

#End Region

#Region " Class Members "

        ''' <summary>
        ''' Created lazily by the Screens property.
        ''' </summary>
        Private _Screens As Dictionary(Of String, Screen)
        Private _MetadataManager As MetadataManager

#End Region

#Region " Class Properties "

        Public ReadOnly Property MetadataManager() As MetadataManager
            Get
                Return _MetadataManager
            End Get
        End Property

        Public ReadOnly Property Screens() As Dictionary(Of String, Screen)
            Get
                If _Screens Is Nothing Then _Screens = New Dictionary(Of String, Screen)
                Return _Screens
            End Get
        End Property

        ''' <summary>
        ''' Returns a new list, so callers can change it without touching the dictionary. It does
        ''' not create the dictionary; with no screens it returns an empty list.
        ''' </summary>
        Public ReadOnly Property GetScreens() As List(Of Screen)
            Get
                If Not _Screens Is Nothing Then
                    Dim sScreens As New List(Of Screen)
                    For Each oScreen As Screen In _Screens.Values
                        sScreens.Add(oScreen)
                    Next
                    Return sScreens
                End If
                Return New List(Of Screen)
            End Get
        End Property

#End Region

#Region " Class Methods "

        ''' <summary>
        ''' An existing name returns the screen already stored, so names never duplicate through
        ''' this overload.
        ''' </summary>
        Public Function AddScreen(ByVal Name As String) As Screen
            If Not Me.Screens.ContainsKey(Name) Then
                Dim oScreen As New Screen(MetadataManager)
                oScreen.Name = Name
                Me.Screens.Add(Name, oScreen)
                Return oScreen
            Else
                Return Me.Screens(Name)
            End If
        End Function

        ''' <summary>
        ''' Unlike the name overload, Dictionary.Add throws on a name that is already present.
        ''' </summary>
        Public Function AddScreen(ByVal Screen As Screen) As Screen
            Me.Screens.Add(Screen.Name, Screen)
            Return Screen
        End Function

        ''' <summary>
        ''' Removes by Name; an unknown name does nothing. Assigning Nothing clears only the ByVal
        ''' parameter, not the caller's reference.
        ''' </summary>
        Public Sub RemoveScreen(ByVal Screen As Screen)
            If Screen IsNot Nothing Then
                Me.Screens.Remove(Screen.Name)
                Screen = Nothing
            End If
        End Sub


#End Region

    End Class
End Namespace
