' Hosts the shared contact details view inside a panel as a display style, applying a chosen
' layout and splitter position to it. RefreshDisplay calls LoadContactDetailsControl, which
' applies the layout, removes the activities tab, sets the splitter and adds the view as a child
' control. Moving the splitter writes the new position back through Splitter_Moved. The layout
' name and splitter position persist through InnerSerialize and InnerDeserialize. The view is
' saved before another contact is shown and before the style closes.
Imports Act.Framework
Imports Act.Framework.Contacts

Public Class ContactDetails
    Inherits BaseDisplayStyle

#Region "Declarations"

#End Region

#Region "Designer Generated"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The flag is ignored, so this constructor behaves like the parameterless one.
    ''' </summary>
    Public Sub New(ByVal LoadDetailsControl As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#End Region

#Region "Properties"
    ''' <summary>
    ''' Name of the layout shown in the contact details view.
    ''' </summary>
    Dim _LayoutName As String
    Overloads Property LayoutName() As String
        Get
            Return _LayoutName
        End Get
        Set(ByVal Value As String)
            ' Comparing first means setting the same name again skips the layout change;
            ' deserialization and the properties control both go through this setter.
            If _LayoutName <> Value Then
                _LayoutName = Value
                ChangeLayout(LayoutName)
            End If
        End Set
    End Property

    Dim _SplitterLocation As Integer
    Private Property SplitterLocation() As Integer
        Get
            Return _SplitterLocation
        End Get
        Set(ByVal Value As Integer)
            _SplitterLocation = Value
            Try
                ' Find searches the whole view tree for a control keyed "Split" and takes the
                ' first match; if none exists, indexing throws and is logged, while the field
                ' keeps the new value.
                Dim Splitter As System.Windows.Forms.Splitter = CType(CType(ACTViews.GetContactDetailsView(False), Control).Controls.Find("Split", True)(0), Windows.Forms.Splitter)
                Splitter.SplitPosition = Value
            Catch ex As Exception
                Logging.WriteToLog("There was an error setting the splitter location for the contact details view: " & ex.ToString, Logging.DiagnosticLevel.Off)
            End Try

        End Set
    End Property

    ''' <summary>
    ''' Returns "Contact Details"
    ''' </summary>
  Public Overrides ReadOnly Property StyleType() As String
    Get
      Return "Contact Details"
    End Get
  End Property

  ''' <summary>
  ''' Readonly name of the display style
  ''' </summary>
  Public Overrides ReadOnly Property StyleName() As String
    Get
      Return "Contact Details"
    End Get
  End Property

  ''' <summary>
  ''' Gets the Display group that this display style should appear in.
  ''' </summary>
  Public Shared ReadOnly Property DisplayGroup() As String
    Get
      Return "Contact"
    End Get
  End Property

  ''' <summary>
  ''' ReadOnly PropertiesControl
  ''' </summary>
  ''' <remarks>Display properties for Contact details</remarks>
  Public Overrides ReadOnly Property PropertiesControl() As System.Windows.Forms.Control
    Get
      ' A new properties control is built on each read, with no data component, bound to this
      ' style so it can read and write LayoutName.
      Return New WelvoVia.ACTPanels.ContactDetailsPropertiesControl(Me, Nothing)
    End Get
  End Property

#End Region

  ''' <summary>Renews ContactDetailsControl</summary>
  ''' <remarks>Reloads the contact details control and refreshes the contact details view</remarks>
  Public Overrides Sub RefreshDisplay(ByVal Component As System.Collections.ICollection)
        ' With no existing view there is nothing to reload or refresh.
        If ACTViews.GetContactDetailsView(False) IsNot Nothing Then
            Try
                LoadContactDetailsControl(False)
                CType(ACTViews.GetContactDetailsView(False), Act.UI.IView).RefreshView()
            Catch ex As Exception
                Logging.WriteToLog("There was an error refreshing the contact details view: " & ex.ToString, Logging.DiagnosticLevel.Errors)

            End Try

        End If
    End Sub


    ''' <summary>
    ''' Returns True only when the version is allowed, the UI host exists and the panel has no
    ''' component or one of exactly type ContactDetailsInfo, since the GetType test rejects
    ''' subclasses. When the version check fails no Return runs, so the function yields the Boolean
    ''' default False.
    ''' </summary>
    Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
        If Globals.IsVersionAllowed = True Then
            If Globals.ACTUI IsNot Nothing AndAlso (Panel.Component Is Nothing OrElse Panel.Component.GetType() Is GetType(ContactDetailsInfo)) Then
                Return True
            Else
                Return False
            End If
        Else
        End If
    End Function

    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)
        xw.WriteStartElement("ContactDetails")
        xw.WriteAttributeString("Layout", LayoutName)
        ' The Integer is written in its string form, which InnerDeserialize reads back with CInt.
        xw.WriteAttributeString("SplitterLocation", SplitterLocation)
        xw.WriteEndElement()
    End Sub


    Protected Overrides Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)
        MyBase.InnerDeserialize(reader)
        Try
            ' Only a ContactDetails element sets the properties; a non-numeric SplitterLocation
            ' makes CInt throw after LayoutName has already been applied, and the error goes to
            ' ErrorController.
            If reader.NodeType = Xml.XmlNodeType.Element Then
                Select Case reader.LocalName
                    Case "ContactDetails"
                        LayoutName = reader("Layout")
                        SplitterLocation = CInt(reader("SplitterLocation"))
                End Select
            End If
        Catch ex As Exception
            ErrorController.HandleError(ex)
        End Try
    End Sub

    Private Sub LoadContactDetailsControl(ByVal RefreshLayout As Boolean)
        Try
            ChangeLayout(LayoutName)
            Try
                Dim Tabs As TabControl = CType(CType(ACTViews.GetContactDetailsView(False), Control).Controls.Find("Tabs", True)(0), TabControl)
                'Check if the activities tab, and remove it.
                Tabs.TabPages.RemoveByKey("activitiesTab")
            Catch ex As Exception

            End Try
            
            Try
                Dim Splitter As System.Windows.Forms.Splitter = CType(CType(ACTViews.GetContactDetailsView(False), Control).Controls.Find("Split", True)(0), Windows.Forms.Splitter)
                ' Zero is treated as no stored position, so for example SplitterLocation="0" opens
                ' the splitter at 300.
                If SplitterLocation <> 0 Then
                    Splitter.SplitPosition = SplitterLocation
                Else
                    Splitter.SplitPosition = 300
                End If
                ' Removing before adding keeps a single subscription, even though this code runs
                ' on every refresh.
                RemoveHandler Splitter.LocationChanged, AddressOf Splitter_Moved
                AddHandler Splitter.LocationChanged, AddressOf Splitter_Moved

                ' The view is added only while the style has no child controls, so repeated
                ' refreshes do not add it again.
                If Me.Controls.Count = 0 Then Me.Controls.Add(ACTViews.GetContactDetailsView(False))
            Catch ex As Exception
                Logging.WriteToLog("There was an error loading the contact details view: " & ex.ToString, Logging.DiagnosticLevel.Errors)

            End Try

        Catch ex As Exception

        End Try

    End Sub

  Public Sub ChangeLayout(ByVal LayoutName As String)
        ACTViews.ChangeLayout(Me, LayoutName)
  End Sub

  Private Sub Splitter_Moved(sender As Object, e As EventArgs)
      ' Stores the splitter's Top as the position, and the property setter then reapplies it to
      ' SplitPosition.
      SplitterLocation = CType(sender, Control).Top
  End Sub

  Public Sub SetContact(Contact As Contact)
      If Contact IsNot Nothing AndAlso ACTViews.GetContactDetailsView(False) IsNot Nothing Then
          Try
              ' Pending edits on the current contact are saved before switching; a failed save is
              ' ignored so that the new contact still shows.
              ACTViews.GetContactDetailsView(False).Save()
          Catch ex As Exception

          End Try

          Try
              ACTViews.GetContactDetailsView(False).ShowContact(Contact)
          Catch ex As Exception
              ErrorController.HandleError(ex)

          End Try

      End If
  End Sub

    
  Private Sub ContactDetails_ParentChanged(sender As Object, e As EventArgs) Handles Me.ParentChanged
      ' The key check stops a second Save button from being added when the style is reparented.
      If ParentPanel IsNot Nothing AndAlso Not ParentPanel.HeaderButtons.ContainsKey("Save") Then
          ' Close removes all header buttons.
          ParentPanel.AddButtonToHeader("Save", "Save the current contact", My.Resources.Save, AddressOf picSave_Click)
      End If
  End Sub

    Public Overrides Sub Close()
        Try
            ' If Save throws, the view is not removed from this style's controls.
            ACTViews.GetContactDetailsView(False).Save()
            Me.Controls.Remove(ACTViews.GetContactDetailsView(False))
        Catch ex As Exception
            ErrorController.HandleError(ex)

        End Try

        Try
            ' This also clears the Save button, which ParentChanged adds again the next time the
            ' style is placed in a panel.
            ParentPanel.RemoveAllHeaderButtons()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Also serves as the handler for the header Save button added in ContactDetails_ParentChanged.
    ''' </summary>
    Private Sub picSave_Click(sender As Object, e As EventArgs) Handles picSave.Click
        ACTViews.GetContactDetailsView(False).Save()
    End Sub


End Class
