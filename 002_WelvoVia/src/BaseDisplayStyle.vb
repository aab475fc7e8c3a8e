' Provides a base display style that saves and restores its settings as XML through overridable
' hooks. Serialize and Deserialize only forward to InnerSerialize and InnerDeserialize, which do
' nothing here, so subclasses supply the actual content. SerializeToString, DeserializeFromString
' and Clone build on that pair with matching writer settings and a fixed skip of three reader
' nodes, so the string layout and that skip must stay in step.
Imports Advent.Common.BusinessObjects
Imports System.Xml
Imports System.IO
Imports System.Text

Public Class BaseDisplayStyle
    Implements IDisplayType

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Overridable ReadOnly Property StyleName() As String Implements IDisplayType.StyleName
        Get
            ' Empty by default until a subclass overrides it.
            Return ""
        End Get
    End Property

    Public Overridable ReadOnly Property StyleType() As String Implements IDisplayType.StyleType
        Get
            Return ""
        End Get
    End Property

    Public ReadOnly Overridable Property PropertiesControl() As System.Windows.Forms.Control Implements IDisplayType.PropertiesControl
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' The base style accepts every panel, and subclasses can narrow this.
    ''' </summary>
    Public Overridable Function IsDisplayStyleAllowed(ByVal Panel As BasePanel) As Boolean Implements IDisplayType.IsDisplayStyleAllowed
        Return True
    End Function

    Private _Component As IDataComponent
    Public Overridable Property Component() As IDataComponent Implements IDisplayType.Component
        Get
            Return _Component
        End Get
        Set(ByVal Value As IDataComponent)
            _Component = Value
        End Set
    End Property

    ''' <summary>
    ''' Walks three parents up and returns Nothing when either of the first two is missing, or when
    ''' the third is not a BasePanel, because the failed cast is caught.
    ''' </summary>
    Protected ReadOnly Property ParentPanel() As BasePanel
        Get
            Try
                If Me.Parent IsNot Nothing AndAlso Me.Parent.Parent IsNot Nothing Then
                    Return CType(Me.Parent.Parent.Parent, BasePanel)
                Else
                    Return Nothing
                End If
            Catch
                Return Nothing
            End Try
        End Get
    End Property

    Public Overridable Sub RefreshDisplay(ByVal Components As System.Collections.ICollection) Implements IDisplayType.RefreshDisplay

    End Sub

    ''' <summary>
    ''' Not overridable, so subclasses change the output through InnerSerialize instead.
    ''' </summary>
    Public Sub Serialize(ByRef xw As System.Xml.XmlWriter) Implements IDisplayType.Serialize
        Me.InnerSerialize(xw)
    End Sub

    Public Sub Deserialize(ByVal reader As System.Xml.XmlReader) Implements IDisplayType.Deserialize
        Me.InnerDeserialize(reader)
    End Sub

    Protected Overridable Sub InnerSerialize(ByRef xw As System.Xml.XmlWriter)

    End Sub

    Protected Overridable Sub InnerDeserialize(ByVal reader As System.Xml.XmlReader)

    End Sub

    Public Overridable Function Print(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pa As PrintProvider.PrintEventArgs) As Boolean Implements IDisplayType.Print
        Return False
    End Function

    Public Overridable Sub Close() Implements IDisplayType.Close

    End Sub

    Public Overridable Function SerializeToString() As String Implements IDisplayType.SerializeToString
        Dim s As New XmlWriterSettings
        s.NewLineChars = vbCrLf
        s.Indent = True
        s.IndentChars = vbTab
        Dim sb As New StringBuilder
        Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, s)
        Me.Serialize(xw)
        ' Flushing and closing before reading sb ensures that all buffered output has reached the
        ' builder.
        xw.Flush()
        xw.Close()
        Return sb.ToString()
    End Function

    Public Overridable Sub DeserializeFromString(ByVal XML As String) Implements IDisplayType.DeserializeFromString
        Dim rs As New XmlReaderSettings
        Dim r As XmlReader = System.Xml.XmlReader.Create(New StringReader(XML), rs)
        ' The three reads move past the nodes that come before the serialized content in the
        ' indented layout SerializeToString writes, and input laid out differently leaves the
        ' reader at another node.
        r.Read()
        r.Read()
        r.Read()
        Me.Deserialize(r)
    End Sub

    Public Overridable Function Clone() As IDisplayType Implements IDisplayType.Clone
        Dim s As New XmlWriterSettings
        s.NewLineChars = vbCrLf
        s.Indent = True
        s.IndentChars = vbTab
        Dim sb As New StringBuilder
        Dim xw As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, s)
        Me.Serialize(xw)
        xw.Flush()

        ' The runtime type needs a public parameterless constructor, otherwise CreateInstance
        ' throws.
        Dim d As BaseDisplayStyle = CType(Activator.CreateInstance(Me.GetType()), BaseDisplayStyle)
        ' Component is assigned before Deserialize runs, so an InnerDeserialize override can
        ' already read it.
        d.Component = Me.Component

        Dim rs As New XmlReaderSettings
        Dim r As XmlReader = System.Xml.XmlReader.Create(New StringReader(sb.ToString()), rs)
        r.Read()
        r.Read()
        r.Read()
        d.Deserialize(r)

        Return d
    End Function
End Class
