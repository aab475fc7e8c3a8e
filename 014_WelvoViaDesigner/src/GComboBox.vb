' Extends GenericComboBox so that its inner text box's TextChanged and LostFocus are raised again
' as TextBoxChanged and TextBoxLostFocus, with the combo box as sender. The handlers are attached
' when the child named "textBox1" is added and removed when it is taken away.
Imports Act.Shared.Windows.Forms

Public Class GComboBox
	Inherits GenericComboBox

	Public Event TextBoxChanged(ByVal sender As Object, ByVal e As EventArgs)
	Public Event TextBoxLostFocus(ByVal sender As Object, ByVal e As EventArgs)

	Private Sub TextBox_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
		RaiseEvent TextBoxChanged(Me, New EventArgs)
	End Sub
	Private Sub TextBox_LostFocus(ByVal sender As Object, ByVal e As EventArgs)
		RaiseEvent TextBoxLostFocus(Me, New EventArgs)
	End Sub

	''' <summary>
	''' The name check picks the inner text box out of any child control; hooking happens through
	''' the TextBox property at the moment the child is added.
	''' </summary>
	Private Sub GComboBox_ControlAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlAdded
		If e.Control.Name = "textBox1" Then
			AddHandler TextBox.LostFocus, AddressOf TextBox_LostFocus
			AddHandler TextBox.TextChanged, AddressOf TextBox_TextChanged
		End If
	End Sub

	Private Sub GComboBox_ControlRemoved(ByVal sender As Object, ByVal e As System.Windows.Forms.ControlEventArgs) Handles Me.ControlRemoved
		If e.Control.Name = "textBox1" Then
			RemoveHandler TextBox.TextChanged, AddressOf TextBox_TextChanged
			RemoveHandler TextBox.LostFocus, AddressOf TextBox_LostFocus
		End If
	End Sub

	Public Overrides Property ForeColor() As System.Drawing.Color
		Get
			Return MyBase.ForeColor
		End Get
		Set(ByVal Value As System.Drawing.Color)
			MyBase.ForeColor = Value
		End Set
	End Property
End Class
