' Builds a page that shows one grid of records, chosen from the Table and Relationship query
' parameters. Page_Load finds the custom table and relationship, picks a ShowTypes value, and
' reads the current contact, company and group IDs from the session. It then loads the grid user
' control, sets its members by reflection, and adds it to phGrid. Errors are written HTML-encoded
' to the response instead of being thrown.
Imports System.Reflection
Imports System.Web.UI
Imports WelvoVia.Designer

Partial Class _Default
    Inherits Act.Web.Framework.Page
    Implements System.Web.SessionState.IRequiresSessionState

    Protected ReadOnly Property Profile() As System.Web.Profile.DefaultProfile
        Get
            Return CType(Context.Profile, System.Web.Profile.DefaultProfile)
        End Get
    End Property

    Protected ReadOnly Property ApplicationInstance() As System.Web.HttpApplication
        Get
            Return Context.ApplicationInstance
        End Get
    End Property

    Private ACTApp As Act.Framework.ActFramework

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        ACTApp = ACTSessionManager.Framework

        Dim CurrentContactID As String
        Dim CurrentCompanyID As String
        Dim CurrentGroupID As String

        Dim theST As ShowTypes

        Try

            Dim sTable As String = ""
            Dim sEntity As String = ""
            Dim rel As DRARAVAN.Relationship = Nothing
            Dim ct As DRARAVAN.CustomTable = Nothing
            Dim grid As Control

            sTable = Request.QueryString("Table")
            sEntity = Request.QueryString("Relationship")

            Try
                ' A missing or unparsable ShowType makes Parse throw, which is swallowed, so theST
                ' keeps its default of 0, ContactChildRecords.
                theST = CType([Enum].Parse(GetType(ShowTypes), Request.QueryString("ShowType")), Integer)

            Catch ex As Exception

            End Try

            If sTable <> "" Then
                ' When Table is absent, ct stays Nothing, and custom-table mode cannot be chosen
                ' below.
                ct = Globals.CTM.CustomTable(sTable)
            End If

            rel = Globals.MetaDataManager.GetRelationship(sEntity)

            Me.Title = Server.HtmlEncode(sTable)

            ' A missing session entry converts to Nothing and is passed to the grid as is.
            CurrentContactID = CType(ACTSessionManager.ACTSession("CurrentContactID"), String)
            CurrentCompanyID = CType(ACTSessionManager.ACTSession("CurrentCompanyID"), String)
            CurrentGroupID = CType(ACTSessionManager.ACTSession("CurrentGroupID"), String)

            ' A found relationship always outranks the table. Only with no relationship and a
            ' found table is CustomTable forced. For example, a relationship whose parent is
            ' Company gives CompanyChildRecords whatever ShowType said. A parent other than
            ' Contact, Company or Group leaves the query-string value in place.
            If rel Is Nothing = True AndAlso ct Is Nothing = False Then

                theST = ShowTypes.CustomTable

            Else

                If rel Is Nothing = False Then
                    If rel.ParentTableName = "Contact" Then
                        theST = ShowTypes.ContactChildRecords
                    End If

                    If rel.ParentTableName = "Company" Then
                        theST = ShowTypes.CompanyChildRecords
                    End If

                    If rel.ParentTableName = "Group" Then
                        theST = ShowTypes.GroupChildRecords
                    End If
                End If

            End If

            grid = Page.LoadControl("../designer/grid.ascx")

            Dim myupdatepanel As UpdatePanel

            myupdatepanel = CType(grid.FindControl("UpdatePanel"), UpdatePanel)

            Try

                ' GetProperty and GetField return Nothing for a missing member, so the call
                ' throws. The catch below then skips the remaining setters, but the grid is still
                ' added.
                grid.GetType.GetProperty("Rel", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetProperty).SetValue(grid, rel, New Object() {})

                grid.GetType.GetProperty("SetTable", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetProperty).SetValue(grid, ct, New Object() {})

                grid.GetType.GetField("CurrentContactID", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetField).SetValue(grid, CurrentContactID)
                grid.GetType.GetField("CurrentCompanyID", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetField).SetValue(grid, CurrentCompanyID)
                grid.GetType.GetField("CurrentGroupID", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetField).SetValue(grid, CurrentGroupID)

                ' The grid has its own ShowTypes enum (same order), so the value goes over by number.
                Dim st As PropertyInfo = grid.GetType.GetProperty("SetShowType", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.SetProperty)
                ' For example, CustomTable has value 4 here and becomes the grid's member with
                ' value 4.
                st.SetValue(grid, [Enum].ToObject(st.PropertyType, theST), New Object() {})

            Catch ex As Exception
                Me.Response.Write(Server.HtmlEncode("Error loading table: " & ex.ToString))
            End Try

            Me.phGrid.Controls.Add(grid)
        Catch ex As Exception
            Me.Response.Write(Server.HtmlEncode(ex.ToString))
        End Try

    End Sub

    ''' <summary>
    ''' Values go to the grid by position, so reordering or inserting members here changes which
    ''' kind of records the grid shows.
    ''' </summary>
    Enum ShowTypes
        ContactChildRecords
        CompanyChildRecords
        GroupChildRecords
        CSEChildRecords
        CustomTable
        Contacts
        Companies
        Groups
    End Enum

End Class
