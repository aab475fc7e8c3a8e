''' <summary>
''' Shows a calendar and returns the picked date through a delegate passed to the constructor.
''' Selecting a date invokes that callback with the start of the selection and then closes the form,
''' while Cancel closes without calling it.
''' </summary>
Public Class CalendarPopup
    Public Delegate Sub ReturnDate(ByVal newDate As DateTime)
    Public ret As ReturnDate

    Public Sub New(ByVal retSub As ReturnDate)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ret = retSub
    End Sub
    Private Sub CalendarPopup_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub Calendar_DateChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Calendar.DateChanged

    End Sub

    Private Sub Calendar_DateSelected(ByVal sender As Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles Calendar.DateSelected
        ' retSub must be non-Nothing, as it is invoked without a check, and the callback runs
        ' before Close.
        ret.Invoke(Calendar.SelectionStart)
        Me.Close()
    End Sub
End Class
