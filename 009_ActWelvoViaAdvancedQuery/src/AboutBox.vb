Imports System.Reflection
Imports Act.WelvoVia.QueryFramework

''' <summary>
''' Shows the name, version and copyright of the program and of the query engine it uses.
''' </summary>
Public Class AboutBox
    Private _QueryEngine As QueryEngine
    Private _AppEntryAssembly As [Assembly]

    Public Sub New(ByVal QueryEngine As QueryEngine)

        ' This call is required by the designer.
        InitializeComponent()

        _QueryEngine = QueryEngine
    End Sub

    Public Property AppEntryAssembly() As [Assembly]
        Get
            Return _AppEntryAssembly
        End Get
        Set(ByVal value As [Assembly])
            _AppEntryAssembly = value
        End Set
    End Property

    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        lblAbout.Text = Describe(AppEntryAssembly) & vbCrLf & vbCrLf & "Query engine: " & Describe(_QueryEngine.GetType().Assembly)
    End Sub

    Private Function Describe(ByVal a As [Assembly]) As String
        Dim Copyright As String = ""
        For Each c As AssemblyCopyrightAttribute In a.GetCustomAttributes(GetType(AssemblyCopyrightAttribute), False)
            Copyright = c.Copyright
        Next
        Return a.GetName().Name & vbCrLf & "Version " & a.GetName().Version.ToString & vbCrLf & Copyright
    End Function

End Class
