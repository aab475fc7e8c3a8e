' Loads record-manager rules from a spreadsheet at ACT logon and applies them whenever the current
' contact changes. AfterLogon finds the target group and reads two worksheets into three lookup
' tables, all keyed to an ACT user logon name: state abbreviation, full five-digit zip, and
' three-digit zip prefix. RunZipCodeAssignment only touches contacts in that group. For each one
' it tries the state first, then the full zip, then the prefix, and updates the record manager
' only when it differs. The tables and group are filled only in AfterLogon, so assignment depends
' on that having run first. GetExcelData reads a worksheet through the Jet OLE DB provider, and
' GetDRValue turns DBNull cells into empty strings.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports ACT.Framework
Imports ACT.UI
Imports Act.UI.Core
Imports Act.Framework.Groups
Imports Act.Framework.Contacts
Imports Act.Framework.MutableEntities
Imports Act.Framework.Opportunities
Imports Act.Framework.Histories
Imports Act.Framework.Activities
Imports Act.Framework.Users
Imports Act.Framework.Companies

Public Class ACT_Script_Script
    Inherits ACTScriptBaseClass

    ''' <summary>
    ''' Maps the ABBR column to the ACT USERNAME column. On a duplicate abbreviation the first row
    ''' is kept and later rows are skipped.
    ''' </summary>
    Dim States As Hashtable = New Hashtable
    ''' <summary>
    ''' Maps a full zip from the third column to the logon name in the fourth column.
    ''' </summary>
    Dim Zips As Hashtable = New Hashtable
    ''' <summary>
    ''' Filled from rows whose third column is blank, keyed by the first column with the logon name
    ''' from the second. It is matched against the first three characters of a contact's zip.
    ''' </summary>
    Dim ShortZips As Hashtable = New Hashtable
    ''' <summary>
    ''' Set in AfterLogon when a group name matches exactly. RunZipCodeAssignment exits at once
    ''' while it is Nothing.
    ''' </summary>
    Dim Group As Group = Nothing

    Public Sub New(ByVal ACTFwk As Act.Framework.ActFramework, ByVal ACTUI As Act.UI.ActApplication, ByVal MetadataManager As WelvoVia.Designer.MetaDataManager)
        MyBase.New(ACTFwk, ACTUI, MetadataManager)
    End Sub

    Public Overrides Sub AfterLogon()
        Dim excelfile = "C:\Users\JohnSample\Desktop\Zip.xls"

        If String.IsNullOrEmpty(excelfile) Then
            MsgBox("You must specify a spreadsheet")
        ElseIf File.Exists(excelfile) = False Then
            MsgBox("Cannot find spreadsheet file " & excelfile)
        Else
            ' Every group is scanned, so if several share the name, the last one wins.
            For Each grp As Group In ACTFwk.Groups.GetGroups(Nothing)
                If grp.Name = "Zip code Record Manager Assignments" Then
                    Group = grp
                End If
            Next

            If Group Is Nothing Then
                MsgBox("Cannot find Group")
            End If

            ' A failed read returns Nothing, and the empty DataTable substitute makes the loop run
            ' zero times.
            Dim ds As DataSet = GetExcelData(excelfile, "State Assignments")
            Dim dt As DataTable = If(ds Is Nothing, New DataTable, ds.Tables(0))
            For Each dr As DataRow In dt.Rows
                Dim state As String = GetDRValue(dr, "ABBR")
                If String.IsNullOrEmpty(state) = False Then
                    If States.ContainsKey(state) = False Then
                        Dim User As String = GetDRValue(dr, "ACT USERNAME")
                        If String.IsNullOrEmpty(User) = False Then
                            States.Add(state, User)
                        End If
                    End If
                End If
            Next

            ds = GetExcelData(excelfile, "Zip Code Assignments")
            dt = If(ds Is Nothing, New DataTable, ds.Tables(0))
            For Each dr As DataRow In dt.Rows
                ' Columns are read by position, not by header. A blank or DBNull cell in column 2
                ' gives an empty string, which routes the row to ShortZips.
                Dim ZipCode = dr(2).ToString
                If String.IsNullOrEmpty(ZipCode) Then
                    'this is a short zip
                    ZipCode = dr(0).ToString
                    If ShortZips.ContainsKey(ZipCode) = False Then
                        ShortZips.Add(ZipCode, dr(1))
                    End If
                Else
                    If Zips.ContainsKey(ZipCode) = False Then
                        Zips.Add(ZipCode, dr(3))
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Takes a command id, which it does not use, and runs over the whole current lookup, ending
    ''' with a Complete message.
    ''' </summary>
    Private Sub RunZipCodeAssignment(ByVal commandid As String)
        RunZipCodeAssignment(True)
    End Sub

    ''' <summary>
    ''' True processes every contact in the current lookup; False processes only the current
    ''' contact.
    ''' </summary>
    Private Sub RunZipCodeAssignment(ByVal UseCurrentLookup As Boolean)
        Dim cl As ContactList
        If Group Is Nothing Then
            Exit Sub
        End If
        If UseCurrentLookup = False AndAlso ACTUI.ApplicationState.CurrentContact Is Nothing Then
        Else
            ' If the current contact is flagged IsUser, the whole run stops, in lookup mode as
            ' well.
            If GetValue(ACTUI.ApplicationState.CurrentContact, "IsUser") = True Then
                Exit Sub
            End If
            If UseCurrentLookup Then
                cl = ACTUI.ApplicationState.CurrentContactList
            Else
                cl = ACTFwk.Contacts.GetContactAsContactList(ACTUI.ApplicationState.CurrentContact)
            End If
            For Each contact As Contact In cl

                Dim IsInGroup As Boolean = False
                ' Membership is tested by comparing ID strings against every group contact. The
                ' group's contacts are fetched again for each contact processed.
                For Each c As Contact In Group.GetContacts(Nothing)
                    If c.ID.ToString = contact.ID.ToString Then
                        IsInGroup = True
                    End If
                Next

                If IsInGroup Then

                    'state first if populated
                    Dim State As String = GetValue(contact, "State")
                    Dim ZipCode As String = GetValue(contact, "ZIP Code")

                    If String.IsNullOrEmpty(State) = False AndAlso States.ContainsKey(State) Then
                        Dim User = GetUser(CStr(States(State)))
                        If User IsNot Nothing Then
                            ' Comparing display names avoids calling Update when the manager is
                            ' already correct.
                            If contact.RecordManager <> User.DisplayName Then
                                contact.SetRecordManager(User)
                                contact.Update()
                            End If
                        End If
                    ElseIf String.IsNullOrEmpty(ZipCode) = False Then
                        ' Keeps at most five characters: "12345-6789" becomes "12345", and shorter
                        ' values stay as they are.
                        ZipCode = ZipCode.Substring(0, Math.Min(ZipCode.Length, 5))
                        If String.IsNullOrEmpty(ZipCode) = False AndAlso Zips.ContainsKey(ZipCode) = True Then
                            Dim User = GetUser(CStr(Zips(ZipCode)))
                            If User IsNot Nothing Then
                                If contact.RecordManager <> User.DisplayName Then
                                    contact.SetRecordManager(User)
                                    contact.Update()
                                End If
                            End If
                        ElseIf String.IsNullOrEmpty(ZipCode) = False AndAlso ZipCode.Length >= 3 AndAlso ShortZips.ContainsKey(ZipCode.Substring(0, 3)) Then
                            Dim User = GetUser(CStr(ShortZips(ZipCode.Substring(0, 3))))
                            If User IsNot Nothing Then
                                If contact.RecordManager <> User.DisplayName Then
                                    contact.SetRecordManager(User)
                                    contact.Update()
                                End If
                            End If
                        End If
                    End If
                End If
            Next

            ' The message appears only for lookup runs, so switching contacts shows no popup.
            If UseCurrentLookup Then
                MsgBox("Complete")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Matches the logon name against each ACT user. It returns Nothing when none matches, and
    ''' callers then leave the contact unchanged.
    ''' </summary>
    Private Function GetUser(ByVal Name As String) As User
        For Each User As User In ACTFwk.Users.Users
            If User.UserLogOn = Name Then
                Return User
            End If
        Next
        Return Nothing
    End Function

    Private Function GetExcelData(ByVal strFileName As String, ByVal worksheet As String) As DataSet
        Dim strConn As String

        ' Excel 8.0 targets .xls workbooks. HDR=Yes turns the first row into column names, which
        ' lets "ABBR" and "ACT USERNAME" be looked up, and IMEX=1 reads mixed-type columns as
        ' text.
        strConn = "Provider=Microsoft.Jet.OLEDB.4.0;" & _
                    "Data Source=" & strFileName & ";" & _
                    "Extended Properties=""" & _
                    "Excel 8.0;" & _
                    "HDR=Yes;" & _
                    "IMEX=1" & _
                    """;"
        Dim objConn As New OleDbConnection(strConn)

        Try

            ' A worksheet name followed by "$" selects that entire sheet.
            Dim objDA As New Data.OleDb.OleDbDataAdapter("SELECT * FROM [" & worksheet & "$]" _
                                                     , objConn)

            Dim ds As New DataSet("CSV")
            ' The filled table is named after the file path; callers only use Tables(0).
            objDA.Fill(ds, strFileName)

            objDA.Dispose()
            objConn.Dispose()


            Return ds

        Catch ex As Exception
            ' Any failure is shown to the user, and Nothing is returned.
            MsgBox(ex.Message)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' An unknown column name makes the DataRow indexer throw. A DBNull cell returns "", and any
    ''' other value is converted with CStr.
    ''' </summary>
    Public Function GetDRValue(ByVal dr As DataRow, ByVal ColumnName As String) As String
        Dim ColumnValue As Object = dr(ColumnName)
        If ColumnValue Is DBNull.Value Then
            Return ""
        Else
            Return CStr(ColumnValue)
        End If
    End Function

    Public Overrides Sub BeforeLogOff()
    End Sub

    Public Overrides Sub ViewLoaded()
        'Do script operations when the view is loaded
    End Sub
    Public Overrides Sub CurrentContactChanged(ByVal Contact As Act.Framework.Contacts.Contact)
        ' Each contact switch runs the assignment for that single contact only.
        RunZipCodeAssignment(False)
    End Sub

    Public Overrides Sub CurrentCompanyChanged(ByVal Company As Act.Framework.Companies.Company)
    End Sub

    Public Overrides Sub CurrentGroupChanged(ByVal Group As Act.Framework.Groups.Group)
    End Sub

    Public Overrides Sub CurrentOpportunityChanged(ByVal Opportunity As Act.Framework.Opportunities.Opportunity)
    End Sub

    Public Overrides Sub HistoryCreated(ByVal History As Act.Framework.Histories.History)
    End Sub

    Public Overrides Sub HistoryDeleted()
    End Sub

    Public Overrides Sub OpportunityCreated(ByVal Opportunity As Act.Framework.Opportunities.Opportunity)
    End Sub

    Public Overrides Sub OpportunityDeleted()
    End Sub

    Public Overrides Sub ActivityCreated(ByVal Activity As Act.Framework.Activities.IActivity)
    End Sub

    Public Overrides Sub ActivityCleared(ByVal Activity As Act.Framework.Activities.IActivity)
    End Sub

    Public Overrides Sub TabLoading(ByVal Tab As ACTTabPage)
    End Sub
End Class
