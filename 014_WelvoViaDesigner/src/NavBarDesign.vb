' Builds a designer form for one meta control type: the constructor loads that type's control
' buttons, sorted by Text, into lstEventlinks, and Load fills lstNavBars from the list passed in
' through SourceList. Callers set the write-only properties after construction and before the form
' loads, because Load reads srclist.
Imports System.Windows.Forms

Public Class NavBarDesign

    Dim MetaControls As New List(Of String)
    Dim eventlinks As New SortedList(Of String, String)
    Dim d As New UI.Dialogs
    Dim ctstr As String
    Public Sub New(ByVal MetaControlType As String)

        Me.mdm = mdm
        InitializeComponent()
        Me.ctstr = MetaControlType

        Me.BindingSource1.DataSource = d.GetControlButtons(MetaControlType).OrderBy(Function(t) t.Text)
        If Me.lstEventlinks.DataSource Is Nothing Then
            For Each t In Me.BindingSource1
                Me.lstEventlinks.Items.Add(t)
            Next
        End If
        Me.lstEventlinks.DisplayMember = "Text"
        Me.lstEventlinks.ValueMember = "DisplayWhen"
    End Sub

    Dim mdm As MetadataManager

    Private Sub NavBarDesign_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' Each entry becomes one row, with the key as its caption and the value kept in Tag; if
        ' SourceList was never set, srclist is Nothing and this loop throws.
        For Each item As KeyValuePair(Of String, String) In srclist
            Dim l = New ListViewItem
            l.Text = item.Key
            l.Tag = item.Value
            Me.lstNavBars.Items.Add(l)
        Next

    End Sub


    Private srclist As SortedList(Of String, String)
    Public WriteOnly Property SourceList As SortedList(Of String, String)
        Set(value As SortedList(Of String, String))
            srclist = value
        End Set
    End Property

    Private ei As List(Of String)
    Public WriteOnly Property EventLists As List(Of String)
        Set(value As List(Of String))
            Me.ei = value
        End Set
    End Property

    Private wd As List(Of String)
    Public WriteOnly Property WhenDescriptions As List(Of String)
        Set(value As List(Of String))
            Me.wd = value
        End Set
    End Property

End Class
