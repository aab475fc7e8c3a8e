''' <summary>
''' Pairs a title label with an editable combo box of relative-date phrases and a calendar button.
''' Callers read and write the entry through Text, and Validate reports whether GetDateFromString
''' accepts it. The calendar popup writes a picked date back into the same text through the
''' ReturnDate callback.
''' </summary>
Public Class DateField
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        cboDate.Items.Add("Last 180 Days")
        cboDate.Items.Add("Last 90 Days")
        cboDate.Items.Add("Last 60 Days")
        cboDate.Items.Add("Last 30 Days")
        cboDate.Items.Add("Last Week")
        cboDate.Items.Add("Yesterday")
        cboDate.Items.Add("Today")
        cboDate.Items.Add("Tomorrow")
        cboDate.Items.Add("Next Week")
        cboDate.Items.Add("Next 30 Days")
        cboDate.Items.Add("Next 60 Days")
        cboDate.Items.Add("Next 90 Days")
        cboDate.Items.Add("Next 180 Days")
        cboDate.Items.Add("Start of Week")
        cboDate.Items.Add("End of Week")
        cboDate.Items.Add("Start of Month")
        cboDate.Items.Add("End of Month")
        cboDate.Items.Add("Start of Quarter")
        cboDate.Items.Add("End of Quarter")
        cboDate.Items.Add("Start of Year")
        cboDate.Items.Add("End of Year")
        ' Starts on "Last Week", and Select(0, 1) highlights the first character of that text.
        cboDate.SelectedItem = "Last Week"
        cboDate.Select(0, 1)
        ' Shows up to twenty of the twenty-one phrases before the drop-down scrolls.
        cboDate.MaxDropDownItems = 20
    End Sub

    Private Sub DateField_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub

    Public Property Title() As String
        Get
            Return lblTitle.Text
        End Get
        Set(ByVal Value As String)
            lblTitle.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Overriding Text makes the control's text the combo box's text, so a caller can set either a
    ''' phrase or a typed date.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            Return cboDate.Text
        End Get
        Set(ByVal Value As String)
            cboDate.Text = Value
        End Set
    End Property

    Public Function Validate() As Boolean
        Try
            Dim dtTest As DateTime
            ' Only whether the call throws matters; the parsed date is discarded, and any
            ' exception turns into False.
            dtTest = GetDateFromString(Trim(Me.Text), True)
        Catch ex As Exception
            Return False
        End Try
        Return True
    End Function

    Private Sub ReturnDate(ByVal newDate As Date)
        ' Writes the picked date in the current culture's short date format, replacing any phrase
        ' that was there.
        Me.Text = newDate.ToShortDateString()
    End Sub

    Private Sub btnCalendar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCalendar.Click
        ' ReturnDate is passed as the callback, and Using disposes the popup once the modal dialog
        ' closes.
        Using popup As New CalendarPopup(AddressOf ReturnDate)
            popup.TopMost = True
            popup.Location = btnCalendar.Location
            popup.ShowDialog()
        End Using
    End Sub
End Class
