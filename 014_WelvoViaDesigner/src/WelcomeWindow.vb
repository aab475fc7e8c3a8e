''' <summary>
''' The window shown at logon to managers and administrators: what the Designer does and where
''' to start. Ticking the box writes DoNotShowWelcomeScreen.txt, which ACTPlugin checks at logon.
''' </summary>
Public Class WelcomeWindow
    Private ReadOnly MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)
        InitializeComponent()
        Me.MetadataManager = MetadataManager
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If chkDoNotShow.Checked Then
            IO.File.WriteAllText(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\WelvoVia Results\WelvoVia Designer\DoNotShowWelcomeScreen.txt", "")
        End If
        MyBase.btnOK_Click(sender, e)
    End Sub
End Class
