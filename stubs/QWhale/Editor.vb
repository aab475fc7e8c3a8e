' Stand-in for the QWhale syntax editor: SyntaxEdit is a plain multi-line text box showing its
' TextSource's text; the VB parser keeps the scheme and the code snippets it is given but colours
' nothing.
Imports System.ComponentModel

Namespace QWhale.Syntax

    <Flags()> Public Enum SyntaxOptions
        None = 0
    End Enum

    ''' <summary>Something that loads its content from a text stream.</summary>
    Public Interface IImport
        Sub LoadStream(ByVal Reader As IO.TextReader)
    End Interface

    ''' <summary>A list of code snippets, loaded as text.</summary>
    Public Class CodeSnippets
        Implements IImport

        Public ReadOnly Property Text As String = ""

        Public Sub LoadStream(ByVal Reader As IO.TextReader) Implements IImport.LoadStream
            _Text = Reader.ReadToEnd()
        End Sub
    End Class

End Namespace

Namespace QWhale.Syntax.Parsers

    Public Class NetSyntaxParser
        Inherits Component

        ' The namespaces whose types the editor offers.
        Private ReadOnly _Namespaces As New List(Of String)

        Public Property XmlScheme As String
        Public Property DefaultState As Integer
        Public Property Options As SyntaxOptions
        Public ReadOnly Property CodeSnippets As New CodeSnippets

        Public Sub RegisterNamespace(ByVal Name As String)
            If Not _Namespaces.Contains(Name) Then _Namespaces.Add(Name)
        End Sub

        Public Sub RegisterAllAssemblies()
        End Sub
    End Class

    Public Class VbParser
        Inherits NetSyntaxParser
    End Class

End Namespace

Namespace QWhale.Editor

    <Flags()> Public Enum GutterOptions
        None = 0
        PaintLineNumbers = 1
    End Enum

    Public Class Gutter
        Public Property Options As GutterOptions
    End Class

    ''' <summary>The editor: a text box over its TextSource.</summary>
    Public Class SyntaxEdit
        Inherits TextBox

        Private _Source As TextSource.TextSource

        Public Sub New()
            Multiline = True
            AcceptsReturn = True
            ScrollBars = ScrollBars.Both
            WordWrap = False
            AcceptsTab = True
            Font = New Font(FontFamily.GenericMonospace, 9)
        End Sub

        Public Sub New(ByVal Container As IContainer)
            Me.New()
            Container.Add(Me)
        End Sub

        Public ReadOnly Property Gutter As New Gutter

        ''' <summary>Puts the caret at the start of the line (0-based) and shows it.</summary>
        Public Sub MoveToLine(ByVal Line As Integer)
            If Line < 0 OrElse Line >= Lines.Length Then Return
            SelectionStart = GetFirstCharIndexFromLine(Line)
            SelectionLength = 0
            ScrollToCaret()
        End Sub
        Public Property Lexer As Syntax.Parsers.NetSyntaxParser

        Public Property Source As TextSource.TextSource
            Get
                Return _Source
            End Get
            Set(ByVal value As TextSource.TextSource)
                If _Source IsNot Nothing Then _Source.Editor = Nothing
                _Source = value
                If value IsNot Nothing Then
                    value.Editor = Me
                    Text = value.Text
                End If
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If _Source IsNot Nothing Then _Source.SetText(Text)
        End Sub

        ''' <summary>Offers the lexer's code snippets (the stand-in has no pop-up list).</summary>
        Public Sub CodeSnippets()
        End Sub
    End Class

End Namespace

Namespace QWhale.Editor.TextSource

    ''' <summary>The text an editor shows, with a caret position to insert at.</summary>
    Public Class TextSource
        Inherits Component

        Private _Text As String = ""
        Friend Editor As SyntaxEdit

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Property Lexer As Syntax.Parsers.NetSyntaxParser

        Public Property Text As String
            Get
                Return _Text
            End Get
            Set(ByVal value As String)
                _Text = If(value, "")
                If Editor IsNot Nothing Then Editor.Text = _Text
            End Set
        End Property

        Friend Sub SetText(ByVal value As String)
            _Text = value
        End Sub

        ''' <summary>Puts the caret at the start of the line (0-based).</summary>
        Public Sub MoveToLine(ByVal Line As Integer)
            If Editor Is Nothing OrElse Line < 0 OrElse Line >= Editor.Lines.Length Then Return
            Editor.SelectionStart = Editor.GetFirstCharIndexFromLine(Line)
            Editor.SelectionLength = 0
        End Sub

        ''' <summary>Inserts the text at the caret.</summary>
        Public Sub Insert(ByVal Value As String)
            If Editor Is Nothing Then
                _Text &= Value
            Else
                Editor.SelectedText = Value
            End If
        End Sub
    End Class

End Namespace
