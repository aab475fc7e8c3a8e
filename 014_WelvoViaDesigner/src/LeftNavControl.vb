Public Class LeftNavControl
    Public Property NavBar As NavBarWrapper

    Public Sub New(ByVal NavBar As NavBarWrapper)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Stored after InitializeComponent, which neither sets nor reads this property.
        Me.NavBar = NavBar
        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
