Imports System.Collections.Specialized
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions
Imports WelvoVia.Designer

''' <summary>
''' The Designer for the web in the web host stand-in, on a fresh copy of the demo database where a
''' "Projects" table with a relationship to Contact (and its screen, with the Contact field) is
''' defined through the Designer's own code, with two projects of Laura Chen (the host's current
''' contact) and one of David Miller; and a "Meetings" table related to groups, with a meeting of
''' each group (Key Accounts is the host's current group), whose form shows two grids: its "Agenda"
''' ("<group> Budget") and its "Minutes" ("<group> Agreed").
''' </summary>
Public Class WebSite
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "web-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Pad As String
    Public ReadOnly Host As WebHost

    Public Sub New()
        Pad = MakeDemo.Build(Folder)
        DeletePersonalFiles()
        Designer(Sub(m) DefineProjects(m))
        Dim port As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Host = New WebHost(AppContext.BaseDirectory, port, New NameValueCollection From {
            {"Act.Database", Pad}, {"Act.User", "Admin"}, {"Act.Password", "admin"},
            {"Act.CurrentContact", "Laura Chen"}, {"Act.CurrentGroup", "Key Accounts"}, {"Application", "WelvoViaDesignerWeb;System.Resources.Extensions"}})
    End Sub

    ''' <summary>Runs Action on the Designer's metadata manager of a logon of Admin (as the web start does).</summary>
    Public Sub Designer(ByVal Action As Action(Of MetaDataManager))
        Dim fw As New Act.Framework.ActFramework
        fw.LogOn(Pad, "Admin", "admin")
        Dim m As New MetaDataManager(fw, Nothing)
        WelvoVia.Designer.Globals.Initialize(Nothing, m)
        m.Activate()
        m.LoadMetaData()
        Action(m)
        fw.LogOff()
    End Sub

    Private Shared Sub DefineProjects(ByVal m As MetaDataManager)
        Dim t As CustomTable = m.CTM.CreateNewTable("Projects", "Projects", Act.Framework.CustomEntities.ParentEntity.Contact)
        For Each f As String In {"Project Name", "Budget"}
            Dim fd As Act.Framework.Database.FieldDescriptor = t.AddField(f, f, f, If(f = "Budget", Act.Framework.Database.FieldDataType.Currency, Act.Framework.Database.FieldDataType.Character), False)
            m.ActFwk.Fields.Save(fd)
            t.AddFieldToList(fd)
            If f = "Project Name" Then m.CTM.SetRequired(fd, True, True)
        Next
        m.CreateNewRelationship("Project Owner", MetaDataManager.EntityTypes.Contact, "Contact", "Projects", "", "Contact", "")
        Dim s As Layout.Screen = m.LayoutManager.Screens("Projects")
        s.NumRows = 3
        s.AddControl(New Layout.ControlItem(t.GetField("Project Name"), New Layout.TableLayoutPosition(0, 0, 1, 1), s))
        s.AddControl(New Layout.ControlItem(t.GetField("Budget"), New Layout.TableLayoutPosition(1, 0, 1, 1), s))
        s.AddControl(New Layout.ControlItem(t.FieldDescriptors.First(Function(f) f.IsContactField), New Layout.TableLayoutPosition(2, 0, 1, 1), s))
        Dim meetings As CustomTable = m.CTM.CreateNewTable("Meetings", "Meetings", Act.Framework.CustomEntities.ParentEntity.Group)
        meetings.AddFieldToList(meetings.AddField("Meeting", "Meeting", "Meeting", Act.Framework.Database.FieldDataType.Character, True))
        m.CreateNewRelationship("Meeting Group", MetaDataManager.EntityTypes.Group, "Group", "Meetings", "", "Group Name", "")
        ' A meeting's form lists its agenda items and its minutes, each in its own grid.
        Dim ms As Layout.Screen = m.LayoutManager.Screens("Meetings")
        ms.NumRows = 2
        Dim children As New List(Of CustomTable)
        For Each child As String In {"Agenda", "Minutes"}
            children.Add(m.CTM.CreateNewTable(child, child, Act.Framework.CustomEntities.ParentEntity.Group))
            children.Last.AddFieldToList(children.Last.AddField("Item", "Item", "Item", Act.Framework.Database.FieldDataType.Character, True))
            ms.AddControl(New Layout.ControlItem(m.CreateNewRelationship("Meeting " & child, MetaDataManager.EntityTypes.CustomEntity, "Meetings", child, "Meeting ID", "Meeting", ""), New Layout.TableLayoutPosition(children.Count - 1, 0, 1, 1), ms))
        Next
        m.Save(WelvoVia.Designer.Globals.MetadataFile, "Projects")
        AddProject(m, "Harbor Remodel", "Laura Chen")
        AddProject(m, "Dock Lights", "Laura Chen")
        AddProject(m, "Trade Show Booth", "David Miller")
        For Each g As Act.Framework.Groups.Group In m.ActFwk.Groups.GetGroups(Nothing)
            Dim row As Act.Framework.CustomEntities.CustomSubEntity = meetings.CreateRow
            meetings.GetField("Meeting").SetValue(row, g.Name & " Review")
            row.Update()
            row.SetGroups(m.ActFwk.Groups.GetGroupAsGroupList(g))
            For Each t2 As CustomTable In children
                Dim item As Act.Framework.CustomEntities.CustomSubEntity = t2.CreateRow
                t2.GetField("Item").SetValue(item, g.Name & If(t2.Name = "Agenda", " Budget", " Agreed"))
                t2.GetField("Meeting ID").SetValue(item, row.ID.ToString)
                item.Update()
            Next
        Next
    End Sub

    ''' <summary>Adds a project of the contact (full name) through the Designer; returns its id.</summary>
    Public Function AddProject(ByVal Name As String, ByVal Contact As String) As Guid
        Dim id As Guid
        Designer(Sub(m) id = AddProject(m, Name, Contact))
        Return id
    End Function

    Private Shared Function AddProject(ByVal m As MetaDataManager, ByVal Name As String, ByVal Contact As String) As Guid
        Dim t As CustomTable = m.CTM.CustomTable("Projects")
        Dim row As Act.Framework.CustomEntities.CustomSubEntity = t.CreateRow
        t.GetField("Project Name").SetValue(row, Name)
        Dim c As Act.Framework.Contacts.Contact = m.ActFwk.Contacts.GetContacts(Nothing).Cast(Of Act.Framework.Contacts.Contact).First(Function(x) x.FullName = Contact)
        row.SetContacts(m.ActFwk.Contacts.GetContactAsContactList(c))
        row.Update()
        Return row.ID
    End Function

    ''' <summary>The full names of the contacts of the Projects row.</summary>
    Public Function ProjectContacts(ByVal ID As Guid) As List(Of String)
        Dim names As New List(Of String)
        Designer(Sub(m) names = m.CTM.CustomTable("Projects").Manager.GetCustomEntitiesByID(Nothing, New Guid() {ID})(0).GetContacts.Cast(Of Act.Framework.Contacts.Contact).Select(Function(c) c.FullName).ToList)
        Return names
    End Function

    ''' <summary>The ids of the Projects rows whose Project Name is Name.</summary>
    Public Function ProjectIDs(ByVal Name As String) As List(Of Guid)
        Dim ids As New List(Of Guid)
        Designer(Sub(m)
                     Dim t As CustomTable = m.CTM.CustomTable("Projects")
                     For Each r As Act.Framework.CustomEntities.CustomSubEntity In t.GetRows(Nothing)
                         If CStr(t.GetField("Project Name").GetValue(r)) = Name Then ids.Add(r.ID)
                     Next
                 End Sub)
        Return ids
    End Function

    ''' <summary>The Designer's personal settings file of the demo database (the web start's user, Admin).</summary>
    Public ReadOnly Property PersonalFile As String
        Get
            Return Directory.GetFiles(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WelvoVia Results", "WelvoVia Designer"), "Demo*-Personal.xml").Single
        End Get
    End Property

    Private Shared Sub DeletePersonalFiles()
        Dim dir As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "WelvoVia Results", "WelvoVia Designer")
        If Directory.Exists(dir) Then
            For Each f As String In Directory.GetFiles(dir, "Demo*-Personal.xml")
                File.Delete(f)
            Next
        End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Host.Dispose()
        DeletePersonalFiles()
        Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>A browser session (its cookies) on the site: opens pages and posts their forms back.</summary>
Public Class Browser
    Private ReadOnly Site As WebSite
    Private ReadOnly Cookies As New CookieContainer
    Public Url As String
    Public Html As String

    Public Sub New(ByVal Site As WebSite)
        Me.Site = Site
    End Sub

    Public Function Open(ByVal Page As String) As String
        Return Send(New Uri(New Uri(Site.Host.Url), Page).ToString, Nothing)
    End Function

    ''' <summary>Posts the page's form: its inputs as they are (text, hidden, checked boxes, selected options) and Fields over them.</summary>
    Public Function Post(ByVal Fields As Dictionary(Of String, String)) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input\s[^>]*>")
            Dim type As String = Attr(m.Value, "type"), name As String = Attr(m.Value, "name")
            If name Is Nothing Then Continue For
            If type = "hidden" OrElse type = "text" OrElse (type = "checkbox" AndAlso m.Value.Contains("checked")) Then form(name) = WebUtility.HtmlDecode(If(Attr(m.Value, "value"), ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]*)""[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim sel As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If sel.Success Then form(m.Groups(1).Value) = WebUtility.HtmlDecode(sel.Groups(1).Value)
        Next
        For Each f In Fields
            form(f.Key) = f.Value
        Next
        Dim action As String = WebUtility.HtmlDecode(Regex.Match(Html, "<form[^>]*action=""([^""]*)""").Groups(1).Value)
        Return Send(New Uri(New Uri(Url), action).ToString, String.Join("&", form.Select(Function(f) WebUtility.UrlEncode(f.Key) & "=" & WebUtility.UrlEncode(f.Value))))
    End Function

    ''' <summary>Clicks the image button or button whose name ends with Name.</summary>
    Public Function Click(ByVal Name As String, Optional ByVal Fields As Dictionary(Of String, String) = Nothing) As String
        Dim all As New Dictionary(Of String, String)(If(Fields, New Dictionary(Of String, String)))
        Dim input As String = Regex.Matches(Html, "<input\s[^>]*>").Cast(Of Match).Select(Function(m) m.Value).First(Function(i) If(Attr(i, "name"), "").EndsWith(Name) OrElse Attr(i, "value") = Name)
        If Attr(input, "type") = "image" Then
            all(Attr(input, "name") & ".x") = "1"
            all(Attr(input, "name") & ".y") = "1"
        Else
            all(Attr(input, "name")) = Attr(input, "value")
        End If
        Return Post(all)
    End Function

    ''' <summary>The full name of the input whose name ends with Name.</summary>
    Public Function InputName(ByVal Name As String) As String
        Return Regex.Matches(Html, "name=""([^""]*)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value).First(Function(n) n.EndsWith(Name))
    End Function

    ''' <summary>The name of the text box beside the label Label (a record form's field).</summary>
    Public Function FieldInput(ByVal Label As String) As String
        Return Regex.Match(Html, ">" & Label & "</span></td><td[^>]*><(?:input|textarea)[^>]*name=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The grid row (its number) that shows Text.</summary>
    Public Function Row(ByVal Text As String) As String
        Return Regex.Match(Html, "dbl:(\d+)(?:(?!</tr>).)*?<td>" & Text & "</td>", RegexOptions.Singleline).Groups(1).Value
    End Function

    ''' <summary>Double-clicks the grid's row that shows Text (the grid's post-back).</summary>
    Public Function DoubleClick(ByVal Text As String) As String
        Return Post(New Dictionary(Of String, String) From {{"__EVENTTARGET", InputName("grdData$sel").Replace("$sel", "")}, {"__EVENTARGUMENT", "dbl:" & Row(Text)}})
    End Function

    ''' <summary>The page the last answer's script opens (window.open or showModalDialog), under designer/.</summary>
    Public ReadOnly Property Opened As String
        Get
            Return "designer/" & WebUtility.HtmlDecode(Regex.Match(Html, "(?:window\.open|showModalDialog)\('\.\./designer/([^']*)'").Groups(1).Value)
        End Get
    End Property

    Private Shared Function Attr(ByVal Tag As String, ByVal Name As String) As String
        Dim m As Match = Regex.Match(Tag, "\s" & Name & "=""([^""]*)""")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function

    Private Function Send(ByVal To_ As String, ByVal Body As String) As String
        Dim r As HttpWebRequest = CType(WebRequest.Create(To_), HttpWebRequest)
        r.Timeout = 600000
        r.CookieContainer = Cookies
        If Body IsNot Nothing Then
            r.Method = "POST"
            r.ContentType = "application/x-www-form-urlencoded"
            Using w As New StreamWriter(r.GetRequestStream)
                w.Write(Body)
            End Using
        End If
        Try
            Using resp As WebResponse = r.GetResponse, rd As New StreamReader(resp.GetResponseStream)
                Html = rd.ReadToEnd
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Using rd As New StreamReader(ex.Response.GetResponseStream)
                Throw New Exception(rd.ReadToEnd, ex)
            End Using
        End Try
        Url = To_
        Return Html
    End Function
End Class
