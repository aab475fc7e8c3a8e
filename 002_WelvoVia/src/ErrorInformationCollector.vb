Imports System.Windows.Forms
Public Class ErrorInformationCollector


    ''' <summary>
    ''' Holds the exception passed to the second constructor; the parameterless constructor leaves
    ''' it Nothing.
    ''' </summary>
    Private _Exception As System.Exception
    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub
    Public Sub New(ByVal Exception As Exception)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        _Exception = Exception
    End Sub
    Private ReadOnly Property Exception() As System.Exception
        Get
            Return _Exception
        End Get
    End Property

    ''' <summary>
    ''' Pre-fills both fields from Globals, so the name and email saved on the last OK appear again.
    ''' </summary>
    Private Sub ErrorInformationCollector_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtName.Text = Globals.ErrorName
        txtEmail.Text = Globals.ErrorEmail
    End Sub

    ''' <summary>
    ''' Saves the edited name and email back to Globals, where the next Load reads them. Any
    ''' exception is shown in a message box and is not passed on.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            Globals.ErrorName = txtName.Text
            Globals.ErrorEmail = txtEmail.Text
        Catch oW As Net.WebException
            MsgBox("Unable to establish a connection to the internet.  Error will not be sent")
        Catch oE As Exception
            MsgBox(oE.ToString)
        End Try
    End Sub

End Class
