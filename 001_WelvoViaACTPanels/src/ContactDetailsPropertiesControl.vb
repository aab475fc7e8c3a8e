Imports Act.UI.LayoutDesigner
Imports Act.Framework

Public Class ContactDetailsPropertiesControl
    Inherits BaseDisplayStyleProperties

#Region "Declarations"
  Private _Component As IDataComponent
  Private _ParentControl As ContactDetails

#End Region

#Region "Designer Generated"
  Public Sub New()
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()
    'Add any initialization after the InitializeComponent() call.
  End Sub
  ''' <summary>
  ''' Component may be Nothing; ContactDetails.PropertiesControl passes Nothing.
  ''' </summary>
  Public Sub New(ByVal ParentControl As ContactDetails, ByVal Component As IDataComponent)
    MyBase.New()

    'This call is required by the Windows Form Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call.
    _ParentControl = ParentControl
    _Component = Component
  End Sub

#End Region

#Region "Properties"
  ''' <summary>
  ''' RW Component
  ''' </summary>
  Public Property Component() As IDataComponent
    Get
      Return _Component
    End Get
    Set(ByVal Value As IDataComponent)
      _Component = Value
    End Set
  End Property
    ''' <summary>
    ''' RO Parent ContactDetails display style
    ''' </summary>
    Public ReadOnly Property ParentControl() As ContactDetails
        Get
            Return _ParentControl
        End Get
    End Property

#End Region
    
    Private Sub ContactDetailsPropertiesControl_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim _LayoutFiles As LayoutFileInfo() = Globals.ACTUI.UILayoutDesignerManager.GetAvailableLayouts(CType(1, LayoutType))
        Dim SelectedLayout As String = ParentControl.LayoutName()

        for each _LayoutFile As LayoutFileInfo in _LayoutFiles
            Dim i As Integer = lstLayouts.Items.Add(_LayoutFile.layoutName)
            ' The stored layout is preselected. If no available layout matches it, the list stays
            ' unselected.
            If _LayoutFile.layoutName = SelectedLayout Then lstLayouts.SelectedIndex = i
        Next
    End Sub

    Private Sub ContactDetailsPropertiesControl_ParentChanged(sender As Object, e As EventArgs) Handles MyBase.ParentChanged
        ' Parent becomes Nothing when this control is detached from its container. Only then is
        ' the chosen layout written back to the display style.
        If Me.Parent Is Nothing AndAlso ParentControl IsNot Nothing Then
            ' The comparison avoids a needless write, since the LayoutName setter reloads the
            ' layout.
            If lstLayouts.SelectedIndex >= 0 AndAlso ParentControl.LayoutName <> lstLayouts.Text Then
                ParentControl.LayoutName = lstLayouts.Text
            End If
        End If
    End Sub
End Class
