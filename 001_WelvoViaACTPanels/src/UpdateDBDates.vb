' Shifts the dates stored in the current database by a user-entered number of days, for whichever
' of opportunities, activities, histories and notes are checked on the form. A button click
' validates the day count and passes it to a dispatcher, which runs each selected updater in a
' fixed order and then resets the status label and progress bar. Each updater fetches its records,
' sizes the progress bar to the record count and moves each record's dates. A failure on one
' record goes to the error handler and the loop continues with the next. The style is offered only
' for an UpdateDBDatesInfo component, when IsVersionAllowed holds and the current database name
' contains "DEMO".
Imports System.ComponentModel
Imports Act.Framework.Histories
Imports Act.Framework.Notes
Imports Act.Framework.Opportunities

Public Class UpdateDBDates
    Inherits WelvoVia.BaseDisplayStyle

    Private Sub UpdateDBDates_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtIntro.Rtf = My.Resources.UpdateDBDatesDescription
    End Sub

#Region "Properties"

    Public Overrides ReadOnly Property StyleType() As String
        Get
            Return "Update DB Dates"
        End Get
    End Property

    Public Overrides ReadOnly Property StyleName() As String
        Get
            Return "Update DB Dates"
        End Get
    End Property

#End Region

#Region "Serialization"

    Protected Overrides Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)
        MyBase.InnerSerialize(xw)
        ' Writes an empty element after the base content, since this style keeps no settings of
        ' its own.
        xw.WriteStartElement("UpdateDBDates")
        xw.WriteEndElement()
    End Sub

#End Region


#Region "Update"

    Private Sub btnUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdate.Click
        ' CInt rounds accepted fractions, so "2.6" becomes 3, and a negative number moves dates
        ' back; a value outside the Integer range makes CInt throw here.
        If IsNumeric(txtDays.Text) Then
            PerformUpdate(CInt(txtDays.Text))
        Else
            MsgBox("Days must be a number")
        End If
    End Sub

    Private Sub PerformUpdate(ByVal NumDays As Integer)

        ' Runs in the order opportunities, activities, histories, notes, and each updater resets
        ' pbStatus.Maximum, so the bar restarts for every record type.
        If optOpportunities.Checked Then
            UpdateOpportunities(NumDays)
        End If
        If optActivities.Checked Then
            UpdateActivities(NumDays)
        End If
        If optHistories.Checked Then
            UpdateHistory(NumDays)
        End If
        If optNotes.Checked Then
            UpdateNotes(NumDays)
        End If

        lblStatus.Text = "Done"
        pbStatus.Value = 0
    End Sub


    Private Sub UpdateHistory(ByVal deltaDays As Integer)
        Dim Index As Long
        lblStatus.Text = "Updating History"
        ' Lets the status label repaint before the loop below holds the UI thread until it
        ' finishes.
        Application.DoEvents()
        Dim HistoryList As HistoryList
        ' Fetches histories for the all-contacts group, sorted by ascending start time, with an
        ' empty filter array.
        HistoryList = ACTApp.Histories.GetHistories(New HistorySortCriteria() {New HistorySortCriteria(New HistoryFieldDescriptor(HistoryField.StartTime), ListSortDirection.Ascending)}, GetAllContactsGroup, Act.Framework.ComponentModel.AggregationType.None, New Act.Framework.IFilterCriteria() {}, False)

        pbStatus.Maximum = HistoryList.Count

        For Each History As History In HistoryList
            Try
                ' Index is set before it is incremented in Finally, so the last of N records shows
                ' N-1 and the value never exceeds Maximum; records that fail still advance it.
                pbStatus.Value = CInt(Index)
                ' Start and end move by the same number of days, so each history keeps its
                ' duration.
                History.StartTime = History.StartTime.AddDays(deltaDays)
                History.EndTime = History.EndTime.AddDays(deltaDays)
                History.Update()
            Catch ex As Exception
                ErrorController.HandleError(ex)

            Finally
                Index += 1
            End Try
        Next
    End Sub


    Private Sub UpdateNotes(ByVal deltaDays As Integer)
        Dim Index As Long
        lblStatus.Text = "Updating Notes"
        Application.DoEvents()
        Dim NoteList As NoteList
        ' Notes are fetched the same way as histories but sorted by display date, and only that
        ' date is moved.
        NoteList = ACTApp.Notes.GetNotes(New NoteSortCriteria() {New NoteSortCriteria(New NoteFieldDescriptor(NoteField.DisplayDate), ListSortDirection.Ascending)}, GetAllContactsGroup, Act.Framework.ComponentModel.AggregationType.None, New Act.Framework.IFilterCriteria() {}, False)

        pbStatus.Maximum = NoteList.Count

        For Each Note As Note In NoteList
            Try
                pbStatus.Value = CInt(Index)
                Note.DisplayDate = Note.DisplayDate.AddDays(deltaDays)
                Note.Update()
            Catch ex As Exception
                ErrorController.HandleError(ex)

            Finally
                Index += 1
            End Try
        Next
    End Sub

    Private Sub UpdateActivities(ByVal deltaDays As Integer)
        Dim Index As Long

        lblStatus.Text = "Updating Activities"
        Application.DoEvents()

        Dim mgr As Act.Framework.Activities.ActivityManager = ACTApp.Activities
        Dim sort As Act.Framework.Activities.ActivitySortCriteria = New Act.Framework.Activities.ActivitySortCriteria(New Act.Framework.Activities.ActivityFieldDescriptor(Act.Framework.Activities.ActivityField.ActualStartTime), System.ComponentModel.ListSortDirection.Ascending)
        Dim flt() As Act.Framework.Activities.IActivityFilterCriteria = New Act.Framework.Activities.IActivityFilterCriteria() {}
        ' Only activities in this fixed range are fetched, so activities outside it are left
        ' unchanged.
        Dim FirstDate As New Date(2000, 1, 1)
        Dim SecondDate As New Date(2010, 12, 31)
        Dim ActivityList As Act.Framework.Activities.ActivityList = mgr.GetActivityList(sort, flt, FirstDate, SecondDate)

        pbStatus.Maximum = ActivityList.Count

        For Each Activity As Act.Framework.Activities.Activity In ActivityList
            Try
                pbStatus.Value = CInt(Index)
                ' Recurring activities (RecurFreq not 0) and cleared activities are skipped but
                ' still counted for progress.
                If (Activity.RecurFreq = 0) Then
                    If Not Activity.IsCleared Then
                        ' Saves after each change, so the end is moved first when going forward
                        ' and the start first when going back; for 10:00–11:00 shifted by +2 days,
                        ' moving the start first would leave the start two days after the end at
                        ' the intermediate Update.
                        If deltaDays > 0 Then
                            Activity.EndTime = Activity.EndTime.AddDays(deltaDays)
                            Activity.Update()
                            Activity.StartTime = Activity.StartTime.AddDays(deltaDays)
                            Activity.Update()
                        Else
                            Activity.StartTime = Activity.StartTime.AddDays(deltaDays)
                            Activity.Update()
                            Activity.EndTime = Activity.EndTime.AddDays(deltaDays)
                            Activity.Update()
                        End If

                    End If
                End If
            Catch ex As Exception
                ErrorController.HandleError(ex)
            Finally
                Index += 1
            End Try
        Next
    End Sub

    Private Sub UpdateOpportunities(ByVal deltaDays As Integer)
        Dim Index As Long
        lblStatus.Text = "Updating Opportunities"
        Application.DoEvents()
        Dim OpportunityList As OpportunityList = ACTApp.Opportunities.GetOpportunities(Nothing)

        pbStatus.Maximum = OpportunityList.Count

        For Each Opp As Opportunity In OpportunityList
            Try
                pbStatus.Value = CInt(Index)


                ' Open opportunities shift their open and estimated close dates. Inactive ones
                ' keep their dates but are still saved below.
                If Opp.Status = OpportunityStatus.Open Then
                    Opp.OpenDate = Opp.OpenDate.AddDays(deltaDays)
                    Opp.EstimatedCloseDate = Opp.EstimatedCloseDate.AddDays(deltaDays)

                ElseIf Opp.Status <> OpportunityStatus.Inactive Then

                    ' Other statuses also shift the actual close date. The status is set to Open
                    ' while the open and estimated close dates change, then restored from
                    ' TempState.
                    Dim TempState As OpportunityStatus = Opp.Status
                    Opp.ActualCloseDate = Opp.ActualCloseDate.AddDays(deltaDays)
                    Opp.Status = OpportunityStatus.Open
                    Opp.OpenDate = Opp.OpenDate.AddDays(deltaDays)
                    Opp.EstimatedCloseDate = Opp.EstimatedCloseDate.AddDays(deltaDays)
                    Opp.Status = TempState

                End If
                ' Opportunities are saved through their non-public Update, as UpdateFields does.
                GetType(Opportunity).GetMethod("Update", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Opp, New Object() {})

            Catch ex As Exception
                ErrorController.HandleError(ex)
            Finally
                Index += 1
            End Try
        Next
    End Sub

#End Region


    Public Overrides Sub RefreshDisplay(ByVal Component As System.Collections.ICollection)

    End Sub

    Public Overrides Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean
        If IsVersionAllowed Then
            If Panel.Component.GetType Is GetType(UpdateDBDatesInfo) Then
                ' UCase makes the match case-insensitive, so a database named "mydemo" becomes
                ' "MYDEMO", contains "DEMO" and is allowed.
                If (UCase(ACTApp.CurrentDatabase).IndexOf("DEMO") <> -1) Then
                    Return True

                Else
                    Return False
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Public Overrides Sub Close()

    End Sub

End Class
