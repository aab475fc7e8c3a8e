''' <summary>
''' The dashboard's start inside ACT!: ACT! loads this plug-in with its window, which goes with its
''' ACT! session to the dashboard's loader; the loader's plug-in driver (ACTDriver) takes them up.
''' </summary>
Public Class ACTPlugin
    Implements Act.UI.IPlugin

    Public Sub OnLoad(ByVal actApplication As Act.UI.ActApplication) Implements Act.UI.IPlugin.OnLoad
        Dim Loader As New ExternalLoader
        Loader.OnLoad(New Hashtable From {{"ACTUI", actApplication}, {"ACTApp", actApplication.ActFramework}})
    End Sub

    Public Sub OnUnLoad() Implements Act.UI.IPlugin.OnUnLoad
    End Sub

End Class
