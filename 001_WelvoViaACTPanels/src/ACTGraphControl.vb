' Provides a graph display style for ACT panels: it reports its style identity, decides which
' panels may use it, and rebuilds saved fields from XML. Field deserialization binds the field to
' the parent panel's component when a parent panel is set, and to no component otherwise.
Imports WelvoVia.Framework.PanelFramework
Imports Act.WelvoVia
Imports Act.WelvoVia.Framework
Imports Act.Shared
Imports Act.Framework
Imports Act.Shared.Enumerations

Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Xml

Public Class ACTGraphControl
	Inherits GraphControl

	Public Overrides ReadOnly Property StyleType() As String
		Get
			Return "Graph"
		End Get
	End Property
	Public Overrides ReadOnly Property StyleName() As String
		Get
			Return "ACTGraph"
		End Get
	End Property
	Public ReadOnly Property ComponentType() As Globals.ComponentTypes
		Get
			Return CType(Me.Component, IACTDataComponent).ComponentType
		End Get
	End Property
	''' <summary>
	''' AndAlso binds tighter than OrElse, so a panel with no component qualifies; otherwise it must
	''' be an ACT panel whose component is neither contact details nor calendar, and the casts run
	''' only after the panel-type check passes.
	''' </summary>
	Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
		If Globals.IsVersionAllowed Then
			If Panel.Component Is Nothing OrElse _
				Panel.Component.PanelType = "ACT Panel" AndAlso CType(Panel.Component, BaseACTComponent).ComponentType <> Globals.ComponentTypes.ContactDetails AndAlso _
				CType(Panel.Component, BaseACTComponent).ComponentType <> Globals.ComponentTypes.ACTCalendar Then
				Return True
			End If
		End If
		Return False
	End Function

	Protected Overrides Function DeserializeField(ByVal reader As XmlReader) As IField
		If Not reader.IsEmptyElement Then
			' Advances the reader to the first field descriptor element, returning Nothing if the
			' input runs out first.
			Do While reader.LocalName <> "ACTFieldDescriptor" AndAlso reader.LocalName <> "SQLFieldDescriptor"
				If Not reader.Read() Then Return Nothing
			Loop

			Dim field As IField = Nothing
			If ParentPanel IsNot Nothing Then
				If reader.LocalName = "ACTFieldDescriptor" Then
					field = ACTField.Deserialize(reader, Me.ComponentType, Me.ParentPanel.Component)
				ElseIf reader.LocalName = "SQLFieldDescriptor" Then
				End If
			Else
				If reader.LocalName = "ACTFieldDescriptor" Then
					field = ACTField.Deserialize(reader, Me.ComponentType, Nothing)
				End If
			End If

			Return field
		End If

		Return Nothing
	End Function

End Class
