' Binds a check box to a Boolean property of the current CustomSubEntity in CustomEntityList. The
' binding goes through the CurrencyManager that the control's BindingContext supplies for that
' list. Position or item changes on that manager reload Checked from the entity. A user change to
' Checked writes back through the CustomFieldDescriptor. The ignoreChanges flag keeps the reload
' from being written straight back.
Imports Act.Framework.CustomEntities
Imports Act.Framework.ComponentModel.Core

Imports Act.Shared.ComponentModel
Imports Act.Shared.Windows.Forms


Public Class ContactCheckBox
	Inherits CheckBox

#Region " Events "
	<System.ComponentModel.Category("Data"), System.ComponentModel.TypeConverter(GetType(Act.Framework.ComponentModel.ContactListComponentReferenceConverter))> _
		Public Event EnterLeaveChangeEventHandler As EnterLeaveChangeEventHandler
#End Region

#Region " Declarations "
	Private hasChanged As Boolean
	Private ignoreChanges As Boolean
	Private _CurrencyManager As CurrencyManager
	Private prop As System.ComponentModel.PropertyDescriptor

	Private _CustomEntityList As CustomEntityList(Of CustomSubEntity)
#End Region

#Region " Constructor "
	Public Sub New()
		Me.Size = New Size(13, 13)
		Me.FlatStyle = Windows.Forms.FlatStyle.System
		MyBase.Text = ""
		Me.Visible = True
	End Sub
#End Region

#Region " Set checkbox state from underlying entity"
	''' <summary>
	''' Loads Checked from the current entity while ignoreChanges is set, so OnCheckedChanged skips
	''' the write-back. A Nothing value converts to False. A value CBool rejects throws, is
	''' swallowed and leaves Checked unchanged. Finally resets the flag even on error.
	''' </summary>
	Private Sub SetCheckboxState()
		hasChanged = False
		ignoreChanges = True
		Try
			If CurrencyManager.Count > 0 AndAlso CurrencyManager.Position > -1 Then
				Dim ent As CustomSubEntity = TryCast(CurrencyManager.Current(), CustomSubEntity)
				If Not ent Is Nothing AndAlso Not prop Is Nothing Then
					Me.Checked = CBool(prop.GetValue(ent))
				End If
			End If
		Catch ex As Exception

		Finally
			ignoreChanges = False
		End Try
	End Sub
#End Region

#Region " CurrencyManager "
	''' <summary>
	''' Each read detaches the handlers from the previously held manager and attaches them to the
	''' one now returned, so one subscription is kept. It returns Nothing when no list is set, and a
	''' stale manager when BindingContext is Nothing.
	''' </summary>
	Private ReadOnly Property CurrencyManager() As CurrencyManager
		Get
			Try
				If Not Me.CustomEntityList Is Nothing Then
					If Not Me.BindingContext Is Nothing Then
						If Not _CurrencyManager Is Nothing Then
							RemoveHandler _CurrencyManager.PositionChanged, AddressOf PositionChanged
							RemoveHandler _CurrencyManager.ItemChanged, AddressOf ItemChanged
						End If

						_CurrencyManager = TryCast(Me.BindingContext.Item(Me.CustomEntityList), CurrencyManager)
						AddHandler _CurrencyManager.PositionChanged, AddressOf PositionChanged
						AddHandler _CurrencyManager.ItemChanged, AddressOf ItemChanged
					End If
					Return _CurrencyManager
				End If
			Catch ex As Exception
				MsgBox(ex.ToString)
			End Try
			Return Nothing
		End Get
	End Property

	Private Sub ItemChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemChangedEventArgs)
		SetCheckboxState()
	End Sub

	Private Sub PositionChanged(ByVal sender As Object, ByVal e As EventArgs)
		SetCheckboxState()
	End Sub
#End Region

#Region " OnCheckedChanged "
	''' <summary>
	''' Writes only for user changes, with a writable descriptor and an available manager.
	''' </summary>
	Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
		MyBase.OnCheckedChanged(e)

		If Not ignoreChanges Then
			If Not prop Is Nothing AndAlso Not prop.IsReadOnly AndAlso Not CurrencyManager Is Nothing Then
				Try
					Dim ent As CustomSubEntity = TryCast(CurrencyManager.Current(), CustomSubEntity)
					prop.SetValue(ent, Me.Checked)
					hasChanged = False
				Catch ex As Exception

				End Try
			End If
		End If
	End Sub

#End Region

#Region " CustomFieldDescriptor "
	''' <summary>
	''' Setting Nothing clears the descriptor and, outside the designer, disables the box. A
	''' read-only descriptor leaves Enabled as it was.
	''' </summary>
	Public Property CustomFieldDescriptor() As System.ComponentModel.PropertyDescriptor
		Get
			Return Me.prop
		End Get
		Set(ByVal Value As System.ComponentModel.PropertyDescriptor)
			Try
				If Value Is Nothing Then
					prop = Nothing
					Me.Text = Nothing

					If Not Me.DesignMode Then
						Me.Enabled = False
					End If
				Else
					prop = Value
					Me.Text = " "
					If Not Value.IsReadOnly Then
						Me.Enabled = True
					End If
				End If
			Catch ex As Exception
			End Try
		End Set
	End Property
#End Region

#Region " CustomEntityList "
	Public Property CustomEntityList() As CustomEntityList(Of CustomSubEntity)
		Get
			Return _CustomEntityList
		End Get
		Set(ByVal value As CustomEntityList(Of CustomSubEntity))
			_CustomEntityList = value
		End Set
	End Property
#End Region

	''' <summary>
	''' Matches by reference, not equality, and the loop does not stop, so if the entity appears
	''' twice the last index wins. SetCheckboxState is called explicitly because setting Position to
	''' its current value raises no PositionChanged.
	''' </summary>
	Public Sub SetPosition(ByVal Entity As CustomSubEntity)
		If Not Me.CustomEntityList Is Nothing Then
			For i As Integer = 0 To Me.CustomEntityList.Count - 1
				If Me.CustomEntityList(i) Is Entity Then
					Me.CurrencyManager.Position = i
					SetCheckboxState()
				End If
			Next
		End If
	End Sub

End Class
