Imports System.Reflection

''' <summary>
''' Shows the name, version and copyright of the given assembly.
''' </summary>
Public Class AboutBox

    ''' <summary>
    ''' Stays Nothing until a caller sets it; the getter below then supplies a default.
    ''' </summary>
    Private _AppEntryAssembly As [Assembly]
    Public Property AppEntryAssembly() As [Assembly]
        Get
            ' With no assembly set, the box describes the assembly that holds AboutBox itself, so
            ' it always has a name and version to show.
            If _AppEntryAssembly Is Nothing Then _AppEntryAssembly = GetType(AboutBox).Assembly
            Return _AppEntryAssembly
        End Get
        Set(ByVal Value As [Assembly])
            _AppEntryAssembly = Value
        End Set
    End Property

    Private Sub AboutBox_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim Name As AssemblyName = AppEntryAssembly.GetName()
        Dim Copyright As String = ""
        For Each a As AssemblyCopyrightAttribute In AppEntryAssembly.GetCustomAttributes(GetType(AssemblyCopyrightAttribute), False)
            Copyright = a.Copyright
        Next
        lblAbout.Text = Name.Name & vbCrLf & "Version " & Name.Version.ToString & vbCrLf & Copyright
    End Sub

End Class
