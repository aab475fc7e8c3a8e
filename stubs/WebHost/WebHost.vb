' Stand-in for the web server (IIS) that runs ACT! Premium for Web: hosts an ASP.NET application
' with System.Web.Hosting and serves it over HttpListener, on 127.0.0.1 only.
' Usage: WebHost.exe <build folder of the web application>; the settings are in WebHost.exe.config.
Imports System.Collections.Specialized
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Web
Imports System.Web.Hosting

Public Class WebHost
    Implements IDisposable

    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Host As AppHost
    Public ReadOnly Site As String
    Public ReadOnly Url As String

    Public Shared Sub Main(ByVal args As String())
        Using h As New WebHost(args(0), CInt(ConfigurationManager.AppSettings("Port")), ConfigurationManager.AppSettings)
            Console.WriteLine("Serving " & h.Site & " at " & h.Url & " (Enter stops)")
            ' Without a console (stdin at its end) it serves until the process is stopped.
            If Console.ReadLine() Is Nothing Then Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub

    ''' <summary>
    ''' Makes the site from the build folder (its designer/ pages and web.config, and in bin/ the
    ''' application's assembly with those it references), starts ASP.NET on it with the settings
    ''' (Act.* go to the application's domain data) and listens on 127.0.0.1:Port. Application names
    ''' the application's assembly and any it loads by name only (separated by ;).
    ''' </summary>
    Public Sub New(ByVal BuildFolder As String, ByVal Port As Integer, ByVal Settings As NameValueCollection)
        Site = Path.Combine(Path.GetTempPath, "webhost-" & Guid.NewGuid.ToString("N"))
        CopyFolder(Path.Combine(BuildFolder, "designer"), Path.Combine(Site, "designer"))
        File.Copy(Path.Combine(BuildFolder, "web.config"), Path.Combine(Site, "web.config"))
        Dim bin As String = Path.Combine(Site, "bin")
        Directory.CreateDirectory(bin)
        File.Copy(GetType(WebHost).Assembly.Location, Path.Combine(bin, "WebHost.exe"))
        For Each name As String In Settings("Application").Split(";"c)
            CopyAssembly(BuildFolder, name, bin)
        Next

        Host = CType(ApplicationHost.CreateApplicationHost(GetType(AppHost), "/", Site), AppHost)
        For Each key As String In Settings.AllKeys
            If key.StartsWith("Act.") Then Host.SetData(key, Settings(key))
        Next
        Url = "http://127.0.0.1:" & Port & "/"
        Listener.Prefixes.Add(Url)
        Listener.Start()
        Listener.BeginGetContext(AddressOf OnRequest, Nothing)
    End Sub

    Private Shared Sub CopyFolder(ByVal From As String, ByVal [To] As String)
        Directory.CreateDirectory([To])
        For Each f As String In Directory.GetFiles(From)
            File.Copy(f, Path.Combine([To], Path.GetFileName(f)))
        Next
        For Each d As String In Directory.GetDirectories(From)
            CopyFolder(d, Path.Combine([To], Path.GetFileName(d)))
        Next
    End Sub

    ''' <summary>Copies Name.dll and, from the same folder, every assembly it references.</summary>
    Private Shared Sub CopyAssembly(ByVal Folder As String, ByVal Name As String, ByVal Bin As String)
        Dim file As String = Path.Combine(Folder, Name & ".dll")
        If Not IO.File.Exists(file) OrElse IO.File.Exists(Path.Combine(Bin, Name & ".dll")) Then Return
        IO.File.Copy(file, Path.Combine(Bin, Name & ".dll"))
        For Each r As AssemblyName In Assembly.ReflectionOnlyLoadFrom(file).GetReferencedAssemblies
            CopyAssembly(Folder, r.Name, Bin)
        Next
    End Sub

    Private Sub OnRequest(ByVal Result As IAsyncResult)
        Dim c As HttpListenerContext
        Try
            c = Listener.EndGetContext(Result)
            Listener.BeginGetContext(AddressOf OnRequest, Nothing)
        Catch ex As Exception
            Return
        End Try
        Dim headers As New List(Of String)
        For Each k As String In c.Request.Headers.AllKeys
            headers.Add(k)
            headers.Add(c.Request.Headers(k))
        Next
        Dim body As New MemoryStream
        c.Request.InputStream.CopyTo(body)
        Dim answer As Object() = Host.Process(c.Request.HttpMethod, c.Request.Url.AbsolutePath.TrimStart("/"c), c.Request.Url.Query.TrimStart("?"c), headers.ToArray, body.ToArray)
        c.Response.StatusCode = CInt(answer(0))
        Dim h As String() = CType(answer(1), String())
        For i As Integer = 0 To h.Length - 1 Step 2
            If h(i) <> "Content-Length" AndAlso h(i) <> "Transfer-Encoding" Then c.Response.AddHeader(h(i), h(i + 1))
        Next
        Dim data As Byte() = CType(answer(2), Byte())
        c.Response.ContentLength64 = data.Length
        c.Response.OutputStream.Write(data, 0, data.Length)
        c.Response.Close()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Listener.Close()
        ' Unloaded here and now: ASP.NET's own unload (HttpRuntime.UnloadAppDomain) runs later on a
        ' thread of its own, and Mono was seen to abort a request of another site while it ran.
        AppDomain.Unload(Host.Domain)
        Try
            Directory.Delete(Site, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>Lives in the application's domain and runs each request through ASP.NET.</summary>
Public Class AppHost
    Inherits MarshalByRefObject

    Public Sub SetData(ByVal Name As String, ByVal Value As String)
        AppDomain.CurrentDomain.SetData(Name, Value)
    End Sub

    ''' <summary>Returns the status, the response headers (name, value, ...) and the body.</summary>
    Public Function Process(ByVal Verb As String, ByVal Page As String, ByVal Query As String, ByVal Headers As String(), ByVal Body As Byte()) As Object()
        Dim w As New Request(Verb, Page, Query, Headers, Body)
        HttpRuntime.ProcessRequest(w)
        w.Done.WaitOne()
        Return New Object() {w.Status, w.ResponseHeaders.ToArray, w.Output.ToArray}
    End Function

    Public ReadOnly Property Domain As AppDomain
        Get
            Return AppDomain.CurrentDomain
        End Get
    End Property

    Public Overrides Function InitializeLifetimeService() As Object
        Return Nothing
    End Function
End Class

''' <summary>One request: its verb, headers and body in, its status, headers and body out.</summary>
Friend Class Request
    Inherits SimpleWorkerRequest

    Private ReadOnly Verb As String
    Private ReadOnly Page As String
    Private ReadOnly Query As String
    Private ReadOnly Headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Body As Byte()
    Public Status As Integer = 200
    Public ReadOnly ResponseHeaders As New List(Of String)
    Public ReadOnly Output As New MemoryStream
    Public ReadOnly Done As New Threading.ManualResetEvent(False)

    Public Sub New(ByVal Verb As String, ByVal Page As String, ByVal Query As String, ByVal Headers As String(), ByVal Body As Byte())
        MyBase.New(Page, Query, New StringWriter)
        Me.Verb = Verb
        Me.Page = Page
        Me.Query = Query
        For i As Integer = 0 To Headers.Length - 1 Step 2
            Me.Headers(Headers(i)) = Headers(i + 1)
        Next
        Me.Body = Body
    End Sub

    Public Overrides Function GetHttpVerbName() As String
        Return Verb
    End Function

    Public Overrides Function GetUriPath() As String
        Return "/" & Page
    End Function

    Public Overrides Function GetFilePath() As String
        Return "/" & Page
    End Function

    Public Overrides Function GetPathInfo() As String
        Return ""
    End Function

    Public Overrides Function GetRawUrl() As String
        Return "/" & Page & If(Query = "", "", "?" & Query)
    End Function

    Public Overrides Function GetQueryString() As String
        Return Query
    End Function

    Public Overrides Function GetKnownRequestHeader(ByVal index As Integer) As String
        Dim value As String = Nothing
        Headers.TryGetValue(GetKnownRequestHeaderName(index), value)
        Return value
    End Function

    Public Overrides Function GetUnknownRequestHeader(ByVal name As String) As String
        Dim value As String = Nothing
        Headers.TryGetValue(name, value)
        Return value
    End Function

    Public Overrides Function GetPreloadedEntityBody() As Byte()
        Return Body
    End Function

    Public Overrides Function IsEntireEntityBodyIsPreloaded() As Boolean
        Return True
    End Function

    Public Overrides Function GetRemoteAddress() As String
        Return "127.0.0.1"
    End Function

    Public Overrides Sub SendStatus(ByVal statusCode As Integer, ByVal statusDescription As String)
        Status = statusCode
    End Sub

    Public Overrides Sub SendKnownResponseHeader(ByVal index As Integer, ByVal value As String)
        ResponseHeaders.Add(GetKnownResponseHeaderName(index))
        ResponseHeaders.Add(value)
    End Sub

    Public Overrides Sub SendUnknownResponseHeader(ByVal name As String, ByVal value As String)
        ResponseHeaders.Add(name)
        ResponseHeaders.Add(value)
    End Sub

    Public Overrides Sub SendResponseFromMemory(ByVal data As Byte(), ByVal length As Integer)
        Output.Write(data, 0, length)
    End Sub

    Public Overrides Sub EndOfRequest()
        Done.Set()
    End Sub
End Class
