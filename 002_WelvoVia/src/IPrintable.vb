''' <summary>
''' Something that prints itself onto a page of a print job.
''' </summary>
Public Interface IPrintable
    Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean
End Interface
