' Shows a field security page from the host application's UI assembly inside this dialog for a
' single field descriptor. The caller passes the metadata manager to the constructor and must set
' Field before the dialog loads, because both event handlers use it. On load, reflection changes
' the field's private record type, builds a page and an update process through their non-public
' constructors, links them to a define-fields dialog, focuses the page and docks it. On closing,
' the record type is set back.
Imports System
Imports System.Reflection

Imports Act.Framework.Database
Imports Act.UI.Database

Public Class FieldSecurity
    Inherits BaseDialog

#Region " Private Member Variables "
    Private _MetadataManager As MetaDataManager
    ''' <summary>
    ''' Both event handlers reflect on this object's runtime type, so it must be assigned before
    ''' Load fires.
    ''' </summary>
    Private _Field As FieldDescriptor

#End Region

#Region " Construction and Destruction "
    Public Sub New(ByVal MetadataManager As MetaDataManager)
        MyBase.new()
        InitializeComponent()

        _MetadataManager = MetadataManager
    End Sub
#End Region

#Region " Private Properties "
    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property
#End Region


#Region " Public Properties "
    Public Property Field() As FieldDescriptor
        Get
            Return _Field
        End Get
        Set(ByVal Value As FieldDescriptor)
            _Field = Value
        End Set
    End Property
#End Region

#Region " Private Methods "
    Private Sub FieldSecurity_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.ShowCancelButton = False

        'Force the field's record type to Lookups
        'This allows the user to change the lookup field only in Access Rights
        Dim RecordTypeField As FieldInfo = CObj(Me.Field).GetType().GetField("recordType", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' The value is written into the descriptor instance itself, so the page and process built
        ' below see it, because they receive that same instance.
        RecordTypeField.SetValue(Me.Field, 1)

        'Create and Show the UIProcess Wizard
        Dim Dialog As Act.UI.Database.DefineFieldsDialog = New Act.UI.Database.DefineFieldsDialog(MetadataManager.ActFwk)

        Dim FieldSecurityPageType As System.Type = GetType(Act.UI.ActApplication).Assembly.GetType("Act.UI.Database.Pages.FieldSecurityPage")
        ' CreateInstance together with NonPublic lets InvokeMember call the page's constructor
        ' even if it is not public, passing the framework and the field.
        Dim Page As System.Windows.Forms.UserControl = CType(FieldSecurityPageType.InvokeMember(Nothing, BindingFlags.CreateInstance Or BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Nothing, New Object() {MetadataManager.ActFwk, Me.Field}), System.Windows.Forms.UserControl)
        Dim UpdateFieldProcessType As System.Type = GetType(Act.UI.ActApplication).Assembly.GetType("Act.UI.Database.UpdateFieldProcess")
        Dim Wizard As Object = UpdateFieldProcessType.InvokeMember(Nothing, BindingFlags.CreateInstance Or BindingFlags.DeclaredOnly Or BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, Nothing, New Object() {MetadataManager.ActFwk, Me.Field})
        ' Both private fields are set before OnFocus is invoked, so the page can reach the update
        ' process and the host dialog when it focuses.
        FieldSecurityPageType.GetField("updateProcess", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Page, Wizard)
        FieldSecurityPageType.GetField("wizard", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Page, Dialog)
        ' The dialog gets the same process object as the page, so both work on one update.
        Dialog.CurrentProcess = CType(Wizard, Act.UI.Database.UIProcess)
        FieldSecurityPageType.GetMethod("OnFocus", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Page, New Object() {})

        Page.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Controls.Add(Page)

    End Sub

    Private Sub FieldSecurity_Closing(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.FormClosing
        'Restore the RecordType to "No Type"
        Dim RecordTypeField As FieldInfo = CObj(Me.Field).GetType().GetField("recordType", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' Writes to the same instance that Load changed, which restores the record type once the
        ' dialog closes.
        RecordTypeField.SetValue(Me.Field, -1)
    End Sub


#End Region

End Class
