''' <summary>
''' Holds shared constants for form layout, script error reporting, edition names and export
''' defaults. Callers read them by class name, since the class has no state.
''' </summary>
Public Class Constants


#Region "Constants"

    ''' <summary>
    ''' Default sizes for field controls and grid columns, plus the grid's column count and row
    ''' spacing, used when laying out forms.
    ''' </summary>
    Public Const DEFAULTFIELDCONTROLWIDTH As Integer = 150
    Public Const DEFAULTFIELDCONTROLHEIGHT As Integer = 29
    Public Const DEFAULTCOLUMNWIDTH As Integer = 120
    Public Const DEFAULTNUMBERCOLUMNSINGRID As Integer = 12
    Public Const FORMGRIDROWSPACING As Integer = 27

    ' Extension that will be used for exports
    Public Const METADATAFILEEXTENSION As String = ".draravan.xml"

    Public Const PRODUCTNAME As String = "WelvoVia Designer"
    Public Const COMPANYNAME As String = "WelvoVia Results"

    Public Const SHOWERRORMESSAGE As Boolean = False
    Public Const SCRIPTFILENAME As String = "Designer.Script"
    ' There are 6 lines of code in ScriptAdaptor above the first line of user code - ErrorLIne = Line -6
    Public Const SCRIPTERRORLINEOFFSET As Integer = 6
    ''' <summary>
    ''' String form of SCRIPTERRORLINEOFFSET; change it whenever that value changes.
    ''' </summary>
    Public Const SCRIPTERRORLINEOFFSETSTRING As String = "6"

    Public Const FULLVERSION As String = "Standard"
    Public Const EXPRESSVERSION As String = "Express"
    Public Const LITEVERSION As String = "Lite"

    ''' <summary>
    ''' Lower limits for the size of the form grid, in rows and columns.
    ''' </summary>
    Public Const MINIMUMFORMROWS As Integer = 10
    Public Const MINIMUMFORMCOLUMNS As Integer = 6

    Public Const SCRIPTINGERRORMESSAGE = "There was an error running a script."

    ''' <summary>
    ''' Default choices for what an export includes: every part is on except templates.
    ''' </summary>
    Public Const DEFAULTSAVECUSTOMENTITIES As Boolean = True
    Public Const DEFAULTSAVEMAINENTITIES As Boolean = True
    Public Const DEFAULTSAVELAYOUTS As Boolean = True
    Public Const DEFAULTSAVEGLOBALACTSCRIPTS As Boolean = True
    Public Const DEFAULTSAVETEMPLATES As Boolean = False

    Public Const EXPRESSTEMPLATEFOLDER As String = "Single Table"

#End Region

End Class
