Imports System.Windows.Forms

Public Class BaseDialog

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub 'New

    Public Property Title() As String
        Get
            Return lblTitle.Text
        End Get

        Set(ByVal Value As String)
            lblTitle.Text = Value
        End Set

    End Property

End Class
