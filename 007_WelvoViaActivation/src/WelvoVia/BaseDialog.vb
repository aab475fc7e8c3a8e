' Base Windows Forms dialog whose Title reads and writes its lblTitle label's text.
Namespace WelvoVia
Partial Public Class BaseDialog
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Title stores no value itself; the label text is the only copy.
    ''' </summary>
    Public Property Title() As String
        Get
            Return Me.lblTitle.Text
        End Get
        Set(ByVal value As String)
            Me.lblTitle.Text = value
        End Set
    End Property

End Class
End Namespace
