''' <summary>The Designer's dialogs: ACT!'s dialog, with its title band and OK/Cancel footer.</summary>
Public Class BaseDialog
    Inherits Act.Shared.Windows.Forms.BaseDialog
End Class
