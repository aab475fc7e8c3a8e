Imports Act.Framework
Imports WelvoVia.Designer

''' <summary>
''' The Designer's start for a web request: fills the Designer globals from the ACT! session that
''' the web host keeps for the browser session, loading the same metadata and personal settings as
''' the desktop Designer at logon. Registered as a module in web.config.
''' </summary>
Public Class DesignerStart
    Implements IHttpModule

    Public Sub Init(ByVal context As HttpApplication) Implements IHttpModule.Init
        AddHandler context.PostAcquireRequestState, AddressOf Start
    End Sub

    Private Sub Start(ByVal sender As Object, ByVal e As EventArgs)
        If HttpContext.Current.Session Is Nothing Then Exit Sub
        Dim ActFwk As ActFramework = Act.Web.Framework.ACTSessionManager.Current.Framework
        SyncLock GetType(DesignerStart)
            If Globals.MetadataManager IsNot Nothing AndAlso Globals.MetadataManager.ActFwk Is ActFwk Then Exit Sub
            Dim MetadataManager As New MetaDataManager(ActFwk, Nothing)
            Globals.Initialize(Nothing, MetadataManager)
            MetadataManager.Activate()
            If MetadataManager.LoadMetaData Then MetadataManager.LoadPersonalSettingsFromFile()
        End SyncLock
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub
End Class
