''' <summary>
''' Edits the display settings of one Layout.ControlItem live. The constructor or the ControlItem
''' setter supplies the item, and SetPropertiesFields (also run on Load) enables the panels that
''' suit the item and copies its values into the controls. Each control's change or click handler
''' then writes its value straight back to the item, so there is no separate apply step. OK only
''' closes the form. The four colour swatches share one ColorDialog.
''' </summary>
Public Class FieldProperties
    Private _ControlItem As Layout.ControlItem
    ''' <summary>
    ''' One dialog is reused by all four swatch handlers, and each handler seeds it with the
    ''' matching current colour before showing it.
    ''' </summary>
    Private cd As New ColorDialog

    Public Sub New(ByVal ControlItem As Layout.ControlItem)
        InitializeComponent()

        _ControlItem = ControlItem
    End Sub

    Public Property ControlItem() As Layout.ControlItem
        Get
            Return _ControlItem
        End Get
        Set(ByVal value As Layout.ControlItem)
            ' The backing field is assigned before the test. Nothing disables the whole panel and
            ' skips the refill, which would otherwise dereference the item.
            _ControlItem = value

            If ControlItem Is Nothing Then
                FlowLayoutPanel1.Enabled = False
            Else
                FlowLayoutPanel1.Enabled = True

                SetPropertiesFields()
            End If
        End Set
    End Property

    Private Sub FieldProperties_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetPropertiesFields()
    End Sub

    Private Sub SetPropertiesFields()
        If ControlItem.Field Is Nothing OrElse (ControlItem.Field.ACTFieldType = MetaDataManager.FieldDataTypes.Memo AndAlso Not ControlItem.IsLabel) Then
            pnlFieldHeight.Enabled = True
        Else
            pnlFieldHeight.Enabled = False
        End If

        ' A picture item keeps only row and column span editable. Any other item gets every panel
        ' enabled.
        If ControlItem.IsPicture Then
            pnlLabelText.Enabled = False

            pnlFieldWidth.Enabled = False
            pnlFieldHeight.Enabled = False

            pnlRowSpan.Enabled = True
            pnlColumnSpan.Enabled = True

            pnlLabelFont.Enabled = False
            pnlLabelColor.Enabled = False
            pnlFieldColor.Enabled = False
            pnlFieldTextColor.Enabled = False
            pnlFieldBackgroundColor.Enabled = False
        Else
            pnlLabelText.Enabled = True

            pnlFieldWidth.Enabled = True
            pnlFieldHeight.Enabled = True

            pnlRowSpan.Enabled = True
            pnlColumnSpan.Enabled = True

            pnlLabelFont.Enabled = True
            pnlLabelColor.Enabled = True
            pnlFieldColor.Enabled = True
            pnlFieldTextColor.Enabled = True
            pnlFieldBackgroundColor.Enabled = True
        End If

        ' The width is clamped into the numeric box's Minimum..Maximum range first, because a
        ' NumericUpDown throws when Value is set outside that range. The clamped width is also
        ' stored back on the item.
        If ControlItem.FieldControlWidth < txtFieldWidth.Minimum Then
            ControlItem.FieldControlWidth = txtFieldWidth.Minimum
        End If

        If ControlItem.FieldControlWidth > txtFieldWidth.Maximum Then
            ControlItem.FieldControlWidth = txtFieldWidth.Maximum
        End If

        ' Setting Value raises ValueChanged, so the handlers below run during this refill and
        ' write the same values back to the item.
        txtFieldWidth.Value = ControlItem.FieldControlWidth

        ' Height maps to a line count at 28 units per extra line, the inverse of the formula in
        ' txtNumLines_ValueChanged. For example, a height of DEFAULTFIELDCONTROLHEIGHT + 56 gives
        ' 56 / 28 + 1 = 3 lines. CInt rounds a height that is not an exact multiple to the nearest
        ' line.
        txtNumLines.Value = CInt((ControlItem.FieldControlHeight - Constants.DEFAULTFIELDCONTROLHEIGHT) / 28) + 1

        ' LayoutPosition must be a Layout.TableLayoutPosition, or CType throws
        ' InvalidCastException.
        txtRowSpan.Value = CType(ControlItem.LayoutPosition, Layout.TableLayoutPosition).RowSpan
        txtColumnSpan.Value = CType(ControlItem.LayoutPosition, Layout.TableLayoutPosition).ColumnSpan

        picTextColor.BackColor = ControlItem.LabelTextColor
        picFieldColor.BackColor = ControlItem.FieldBackColor

        picFieldTextColor.BackColor = ControlItem.FieldTextColor
        picFieldBackgroundColor.BackColor = ControlItem.FieldBackgroundColor

        txtLabelText.Text = ControlItem.LabelText
    End Sub

    ''' <summary>
    ''' Although named Leave, this is wired to ValueChanged, so it fires on every change, including
    ''' the ones SetPropertiesFields makes.
    ''' </summary>
    Private Sub txtFieldWidth_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFieldWidth.ValueChanged
        If ControlItem Is Nothing Then
            ' Nothing to do, no item to work with
        ElseIf Not IsNumeric(txtFieldWidth.Text) Then
            ' Field width was null or not a number, do nothing
        Else
            ControlItem.FieldControlWidth = txtFieldWidth.Value
        End If
    End Sub

    Private Sub txtRowSpan_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRowSpan.ValueChanged
        If ControlItem Is Nothing Then
            ' Nothing to do, no item to work with
        ElseIf Not IsNumeric(txtRowSpan.Text) Then
            ' Row span was null or not a number, do nothing
        Else
            ' The span is written into the item's existing position object, not a copy.
            CType(ControlItem.LayoutPosition, Layout.TableLayoutPosition).RowSpan = txtRowSpan.Value
        End If
    End Sub

    Private Sub txtColumnSpan_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtColumnSpan.ValueChanged
        If ControlItem Is Nothing Then
            ' Nothing to do, no item to work with
        ElseIf Not IsNumeric(txtColumnSpan.Text) Then
            ' Column span was null or not a number, do nothing
        Else
            CType(ControlItem.LayoutPosition, Layout.TableLayoutPosition).ColumnSpan = txtColumnSpan.Value
        End If
    End Sub

    Private Sub txtNumLines_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNumLines.ValueChanged
        If ControlItem Is Nothing Then
            ' Nothing to do, no item to work with
        ElseIf Not IsNumeric(txtColumnSpan.Text) Then
            ' Column span was null or not a number, do nothing
        Else
            ' For example, 3 lines gives (3 - 1) * 28 + DEFAULTFIELDCONTROLHEIGHT, which is the
            ' default height plus 56.
            ControlItem.FieldControlHeight = ((txtNumLines.Value - 1) * 28) + Constants.DEFAULTFIELDCONTROLHEIGHT
        End If
    End Sub

    Private Sub picTextColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTextColor.Click
        cd.Color = ControlItem.LabelTextColor

        ' Cancelling the dialog leaves both the swatch and the item unchanged. On OK the swatch
        ' and the item are updated together.
        If cd.ShowDialog(Me) = DialogResult.OK Then
            picTextColor.BackColor = cd.Color
            ControlItem.LabelTextColor = cd.Color
        End If
    End Sub

    Private Sub picFieldColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFieldColor.Click
        cd.Color = ControlItem.FieldBackColor

        If cd.ShowDialog(Me) = DialogResult.OK Then
            picFieldColor.BackColor = cd.Color
            ControlItem.FieldBackColor = cd.Color
        End If
    End Sub

    Private Sub picFieldTextColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFieldTextColor.Click
        cd.Color = ControlItem.FieldTextColor

        If cd.ShowDialog(Me) = DialogResult.OK Then
            picFieldTextColor.BackColor = cd.Color
            ControlItem.FieldTextColor = cd.Color
        End If
    End Sub

    Private Sub picFieldBackgroundColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picFieldBackgroundColor.Click
        cd.Color = ControlItem.FieldBackgroundColor

        If cd.ShowDialog(Me) = DialogResult.OK Then
            picFieldBackgroundColor.BackColor = cd.Color
            ControlItem.FieldBackgroundColor = cd.Color
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Edits are already on the item, so closing is all that remains.
        Close()
    End Sub

    Private Sub txtLabelText_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtLabelText.TextChanged
        ' Runs on every keystroke and also when SetPropertiesFields fills the box.
        ControlItem.LabelText = txtLabelText.Text
    End Sub

    Private Sub btnLabelFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLabelFont.Click
        ' A fresh FontDialog is used here, unlike the shared colour dialog.
        Dim fd As New FontDialog

        If ControlItem.LabelFont IsNot Nothing Then
            fd.Font = ControlItem.LabelFont
        Else
            ' With no font set on the item, the dialog starts from the font of the label on the
            ' item's field control.
            fd.Font = ControlItem.FieldControl.FieldControl.Label.Font
        End If

        ' The item's font changes only on OK.
        If fd.ShowDialog = Windows.Forms.DialogResult.OK Then
            ControlItem.LabelFont = fd.Font
        End If
    End Sub
End Class
