''' <summary>
''' Popup for choosing the date range of the parent panel's component, with the two fields preloaded
''' from the constructor's arguments. Six preset buttons share one handler, which fills the fields
''' with relative phrases or with concrete dates. On close, the field text is written back to the
''' component only when it is not a query component. The panel is refreshed only if either value
''' actually changed.
''' </summary>
Public Class QuickDate
    Inherits PopupForm

    Private _ParentPanel As BasePanel
    Sub New(ByVal ParentPanel As BasePanel, ByVal FromDate As String, ByVal ToDate As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._ParentPanel = ParentPanel
        Me.dfFrom.Text = FromDate
        Me.dfTo.Text = ToDate
    End Sub
    ReadOnly Property ParentPanel() As BasePanel
        Get
            Return _ParentPanel
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing when the parent component's name contains "Query", so closing writes nothing
    ''' back for such components.
    ''' </summary>
    Private ReadOnly Property Component() As ACTEntityComponent
        Get
            If ParentPanel.Component.Name.IndexOf("Query") = -1 Then
                Return CType(ParentPanel.Component, ACTEntityComponent)
            End If
            Return Nothing
        End Get
    End Property

    Private Sub btnToday_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnToday.Click, btnCurrentMonth.Click, btnCurrentWeek.Click, btnNext30Days.Click, btnAllDates.Click, btnLast30Days.Click

        ' The sender's name is read late-bound, and each case matches one handled button.
        Select Case sender.name
            Case "btnToday"
                dfFrom.Text = "Today"
                dfTo.Text = "Today"

            Case "btnCurrentWeek"
                dfFrom.Text = "Start of Week"
                dfTo.Text = "End of Week"

            Case "btnCurrentMonth"
                dfFrom.Text = "Start of Month"
                dfTo.Text = "End of Month"

            Case "btnNext30Days"
                dfFrom.Text = "Today"
                dfTo.Text = "Next 30 Days"

            Case "btnLast30Days"
                dfFrom.Text = "Last 30 Days"
                dfTo.Text = "Today"

            Case "btnAllDates"
                ' 3652 days is about ten years back, mirroring AddYears(10). Both dates are
                ' converted to text implicitly.
                dfFrom.Text = Now.Subtract(New TimeSpan(3652, 0, 0, 0))
                dfTo.Text = Now.AddYears(10)
        End Select


    End Sub

    Private Sub QuickPreferences_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' Runs on every close, because no close reason is checked.
        If Not Component Is Nothing Then
            Dim Change As Boolean = False

            If Not Component.DateFrom = dfFrom.Text Then
                Component.DateFrom = dfFrom.Text
                Change = True
            End If

            If Not Component.DateTo = dfTo.Text Then
                Component.DateTo = dfTo.Text
                Change = True
            End If

            If Change Then ParentPanel.BeginRefreshData(True)
        End If
    End Sub
End Class
