''' <summary>
''' The product's name and version (of the entry assembly when one is given). Erase Personal
''' Settings deletes the user's settings file, so the next logon takes the database's defaults.
''' </summary>
Public Class AboutBox
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    Public Property AppEntryAssembly As Reflection.Assembly
    Public Property AppTitle As String = "WelvoVia Designer"

    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim a As Reflection.Assembly = If(AppEntryAssembly, GetType(AboutBox).Assembly)
        Me.Title = "About " & AppTitle
        lblInfo.Text = AppTitle & vbCrLf & "Version " & a.GetName.Version.ToString & vbCrLf & Constants.COMPANYNAME
    End Sub

    Private Sub lnkErasePersonalSettings_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkErasePersonalSettings.LinkClicked
        IO.File.Delete(Globals.PersonalFile)
        ' Logoff would write them again.
        Globals.DoNotSavePersonalSettings = True
        MsgBox("Your personal settings have been erased.  Restart ACT! to use the default settings.", MsgBoxStyle.Information)
    End Sub
End Class
