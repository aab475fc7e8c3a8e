Imports System.Reflection
Imports Act.WelvoVia.AdvancedQuery
Imports Act.WelvoVia.QueryFramework
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid

''' <summary>The query engine through the AdvancedQuery dialog (shown modeless, so nothing waits for a user).</summary>
Public Class AdvancedQueryDialogTests
    Implements IClassFixture(Of DemoQueryEngine)

    ''' <summary>
    ''' The shared query engine whose base queries and tables each test uses.
    ''' </summary>
    Private ReadOnly Demo As DemoQueryEngine

    Public Sub New(ByVal Demo As DemoQueryEngine)
        Me.Demo = Demo
    End Sub

    ''' <summary>
    ''' Searches the whole control tree; indexing the result throws IndexOutOfRangeException when no
    ''' control has the name.
    ''' </summary>
    Private Shared Function Find(Of T As Control)(ByVal dialog As Form, ByVal name As String) As T
        Return CType(dialog.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Each call adds another base query named Contacts to the shared engine, and selects that
    ''' object, not the first one with the name.
    ''' </summary>
    Private Function ShowWithLine(ByVal Line As QueryItem, Optional ByVal SQL As String = "SELECT CONTACT.* FROM CONTACT") As AdvancedQuery
        Dim contacts As New BaseQuery With {.Name = "Contacts", .QuerySQL = SQL, .FinalSQL = SQL}
        Demo.Engine.BaseQueries.Add(contacts)
        Dim dialog As New AdvancedQuery(Demo.Engine)
        dialog.Show()
        ' The base query is chosen before the line is added, so the line applies to that query's
        ' records.
        Find(Of ComboBox)(dialog, "cboQueries").SelectedItem = contacts
        dialog.QueryItems.Add(Line)
        Return dialog
    End Function

    <Theory>
    <InlineData("SELECT CONTACT.* FROM CONTACT")>
    <InlineData("select contact.* from contact")>
    Public Sub PreviewShowsTheRecordsOfTheChosenBaseQueryAndLines(ByVal SQL As String)
        ' The same lines over an upper-case or a lower-case base query must give the same records.
        Using dialog As AdvancedQuery = ShowWithLine(Demo.Line("CONTACT", "ID/Status", "Equals", "Prospect"), SQL), driver As New DialogDriver()
            Dim results As UltraGrid = Find(Of UltraGrid)(dialog, "grdResults")

            Find(Of Button)(dialog, "btnPreview2").PerformClick()

            Assert.Empty(driver.Messages)
            ' The grid is filled once the preview has run; WaitFor returns False if it never is,
            ' failing the test.
            Assert.True(DialogDriver.WaitFor(Function() results.DataSource IsNot Nothing))
            Dim names As New List(Of String)
            For Each row As DataRow In CType(results.DataSource, DataTable).Rows
                ' Result columns are named table, two underscores, then field.
                names.Add(CStr(row("CONTACT__FULLNAME")))
            Next
            names.Sort()
            Assert.Equal("David Miller, Lucas Brown, Noah Kim", String.Join(", ", names))
            ' The first column of the result band is hidden from the user.
            Assert.True(results.DisplayLayout.Bands(0).Columns(0).Hidden)
        End Using
    End Sub

    <Fact>
    Public Sub UnbalancedParenthesesAreRefusedWithTheValidationMessage()
        Dim line As QueryItem = Demo.Line("CONTACT", "City", "Equals", "Boston")
        ' Two opening parentheses against one closing one leave the query unbalanced.
        line.LParenthesis = "(("
        line.RParenthesis = ")"
        Using dialog As AdvancedQuery = ShowWithLine(line), driver As New DialogDriver()
            Find(Of Button)(dialog, "btnPreview2").PerformClick()

            ' Preview raises both validation messages, in this order, and leaves the grid empty.
            Assert.Equal(New String() {"Your query is not valid.", "The query could not be run because it was invalid."}, driver.Messages)
            Assert.Null(Find(Of UltraGrid)(dialog, "grdResults").DataSource)
        End Using
    End Sub

    <Fact>
    Public Sub OKOnAnInvalidQueryKeepsTheModalDialogOpenWithItsLineAndClosesItWithOKOnceTheQueryIsFixed()
        Dim line As QueryItem = Demo.Line("CONTACT", "City", "Equals", "Boston")
        line.LParenthesis = "(("
        line.RParenthesis = ")"
        Dim contacts As New BaseQuery With {.Name = "Contacts", .QuerySQL = "SELECT CONTACT.* FROM CONTACT", .FinalSQL = "SELECT CONTACT.* FROM CONTACT"}
        Demo.Engine.BaseQueries.Add(contacts)
        ' linesKept stays -1 unless the dialog is still open after the first OK.
        Dim closed As Boolean, linesKept As Integer = -1
        ' The driver calls this for each form shown; BeginInvoke posts the clicks so they run
        ' inside the modal dialog's message loop, after ShowDialog has started.
        Dim steps As Action(Of Form) = Sub(f)
                                           If Not TypeOf f Is AdvancedQuery Then Return
                                           AddHandler f.FormClosed, Sub() closed = True
                                           Find(Of ComboBox)(f, "cboQueries").SelectedItem = contacts
                                           CType(f, AdvancedQuery).QueryItems.Add(line)
                                           f.BeginInvoke(Sub()
                                                             Find(Of Button)(f, "btnOK").PerformClick()
                                                             If Not closed Then linesKept = CType(f, AdvancedQuery).QueryItems.Count
                                                             ' One opening and one closing parenthesis balance
                                                             ' the line, so the second OK closes the dialog with
                                                             ' OK.
                                                             line.LParenthesis = "("
                                                             Find(Of Button)(f, "btnOK").PerformClick()
                                                         End Sub)
                                       End Sub
        Using dialog As New AdvancedQuery(Demo.Engine), driver As New DialogDriver(steps)
            Assert.Equal(DialogResult.OK, dialog.ShowDialog())
            Assert.Equal({"Your query is invalid.  You must fix your query before attempting to click OK."}, driver.Messages)
            Assert.Equal(1, linesKept)
        End Using
    End Sub

    <Theory>
    <InlineData("CONTACT", "ID/Status", "Customer, Prospect, Vendor, Partner")>
    <InlineData("ACTIVITY", "Activity Type", "Call, Meeting, To-do, Personal Activity")>
    <InlineData("HISTORY", "History Type", "Call Completed, Meeting Held, To-do Done, E-mail Sent")>
    Public Sub ValueListOffersTheFieldsChoices(ByVal View As String, ByVal FieldName As String, ByVal Expected As String)
        Using dialog As New AdvancedQuery(Demo.Engine)
            ' PopulateValueDropdown is private and reached through reflection, given the table's
            ' field as its only argument.
            Dim populate As MethodInfo = GetType(AdvancedQuery).GetMethod("PopulateValueDropdown", BindingFlags.Instance Or BindingFlags.NonPublic)
            populate.Invoke(dialog, New Object() {Demo.Engine.TableController.GetTable(View).GetField(FieldName)})

            Dim values As New List(Of String)
            For Each item As Infragistics.Win.ValueListItem In Find(Of UltraComboEditor)(dialog, "cboValues").Items
                values.Add(CStr(item.DataValue))
            Next
            ' The choices must come in the order the field lists them.
            Assert.Equal(Expected, String.Join(", ", values))
        End Using
    End Sub
End Class
