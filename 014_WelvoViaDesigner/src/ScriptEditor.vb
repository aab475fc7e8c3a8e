' A modal dialog for editing one script's source code in a syntax-highlighting editor. On load it
' checks that scripting is available, creates and registers a script if none was assigned, and
' fills the editor. It also prepares the parser and snippets, and builds a tree of tables, fields
' and history or activity types that can be inserted into the text. OK writes the text into the
' script and compiles through the script manager: on errors it restores the old source, lists the
' errors and keeps the dialog open, otherwise it stamps a new version. Reset, help, snippets and a
' pulsing snippets button round it out.
Imports QWhale.Syntax
Imports QWhale.Syntax.Parsers
Imports QWhale.Editor

Public Class ScriptEditor
    Inherits BaseDialog

    Private _Script As WelvoVia.Designer.Scripting.Script
    Private _MetadataManager As MetaDataManager

    Public Sub New(ByVal MetadataManager As MetaDataManager)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _MetadataManager = MetadataManager
    End Sub


    Private ReadOnly Property MetadataManager() As MetaDataManager
        Get
            Return _MetadataManager
        End Get
    End Property

    ''' <summary>
    ''' Assigned by the caller before the dialog is shown; if it is still Nothing at Load, a new
    ''' script is created.
    ''' </summary>
    Public Property Script() As WelvoVia.Designer.Scripting.Script
        Get
            Return _Script
        End Get
        Set(ByVal Value As WelvoVia.Designer.Scripting.Script)
            _Script = Value
        End Set
    End Property
    Private Sub ScriptEditor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Without the scripting feature, Load stops here, so the editor, tree and labels stay
        ' unfilled.
        If Not MetadataManager.ContainsFeature(Globals.Features.Scripting) Then
            Globals.FeatureNotAvailable()
            Return
        End If

        btnOK.Text = "OK"
        btnCancel.Text = "Cancel"

        ' The new script is added to the script manager before the user confirms anything, so
        ' pressing Cancel does not unregister it here.
        If Script Is Nothing Then
            Script = New Scripting.Script(MetadataManager)
            MetadataManager.ScriptManager.AddScript(Script)
        End If

        Me.TextSource1.Text = Script.SourceCode

        DirectCast(Me.VbParser1, NetSyntaxParser).RegisterNamespace("WelvoVia.Designer")
        DirectCast(Me.VbParser1, NetSyntaxParser).RegisterAllAssemblies()

        Dim Snippets As String = My.Resources.VBSnippets
        ' The snippet resource is plain text, so it is wrapped in a StringReader and imported
        ' through the parser's IImport interface.
        DirectCast(Me.VbParser1.CodeSnippets, IImport).LoadStream(New IO.StringReader(Snippets))

        For Each table As CustomTable In MetadataManager.CTM.CustomTables
            'Add the Custom Table

            Dim tableNode As Windows.Forms.TreeNode = Me.treeFields.Nodes.Add(table.Name, table.DisplayName)
            tableNode.Tag = table

            'Add the unique fields
            Dim AddedFieldNames As New Generic.SortedDictionary(Of String, Field)
            For Each Field As Field In table.FieldDescriptors
                ' Some Field objects are actually just mock relations to the true fields on the related
                '  tables. We aren't doing any deep processing in most scenarios that will use this at runtime, so this guy is fine
                ' on screens and such, but we just need to ignore these guys for tabbing and such.
                If Not Field.IsRelatedEntityField Then
                    AddedFieldNames.Add(Field.DisplayName, Field)
                End If
            Next

            For Each Field As Field In AddedFieldNames.Values
                Dim fieldNode As Windows.Forms.TreeNode = tableNode.Nodes.Add(Field.Name, Field.DisplayName)
                fieldNode.Tag = Field
            Next
        Next

        For Each table As ACTEntity In MetadataManager.ATM.ACTEntities
            Dim tableNode As Windows.Forms.TreeNode = Me.treeFields.Nodes.Add(table.DisplayName)
            tableNode.Tag = table

            Dim AddedFieldNames As New Generic.SortedDictionary(Of String, Field)
            For Each Field As Field In table.FieldDescriptors
                If Not Field.IsRelatedEntityField Then
                    ' Here duplicate display names are tolerated: the first field seen wins and
                    ' later ones are skipped.
                    If Not AddedFieldNames.ContainsKey(Field.DisplayName) Then
                        AddedFieldNames.Add(Field.DisplayName, Field)
                    End If
                End If
            Next

            For Each Field As Field In AddedFieldNames.Values
                Dim fieldNode As Windows.Forms.TreeNode = tableNode.Nodes.Add(Field.Name, Field.DisplayName)
                fieldNode.Tag = Field
            Next

            If table.EntityType = MetaDataManager.EntityTypes.History Then
                Dim HistoriesNode As Windows.Forms.TreeNode = tableNode.Nodes.Add("History Types")
                For Each HistoryType As Act.Framework.Histories.HistoryType In MetadataManager.ActFwk.Histories.GetHistoryTypes
                    Dim fieldNode As Windows.Forms.TreeNode = HistoriesNode.Nodes.Add(HistoryType.Name)
                    ' These tags are plain strings, so double-clicking a history or activity type
                    ' inserts its name as text.
                    fieldNode.Tag = HistoryType.Name
                Next
            ElseIf table.EntityType = MetaDataManager.EntityTypes.Activity Then
                Dim HistoriesNode As Windows.Forms.TreeNode = tableNode.Nodes.Add("Activity Types")
                For Each ActivityType As Act.Framework.Activities.ActivityType In MetadataManager.ActFwk.Activities.GetActivityTypes
                    Dim fieldNode As Windows.Forms.TreeNode = HistoriesNode.Nodes.Add(ActivityType.Name)
                    fieldNode.Tag = ActivityType.Name
                Next
            End If

        Next
        Me.Title = Title & " - " & Script.Name

        ' A script that has never been edited keeps Date.MinValue, and its label is left blank
        ' instead of showing a version line.
        If Script.LastEditDate.ToString <> Date.MinValue.ToString Then
            Me.lblVersionDate.Text = "v" & Script.Version & " - Last Edited on " & Script.LastEditDate.ToString & " by " & Script.LastEditUser
        Else
            Me.lblVersionDate.Text = ""
        End If
    End Sub

    Protected Overrides Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The base handler runs first; setting DialogResult to None further down keeps the modal
        ' form open after a failed compile.
        MyBase.btnOK_Click(sender, e)

        ' The previous source is kept so it can be put back if compiling with the new text fails.
        Dim oldSourceCode As String = Script.SourceCode
        Script.SourceCode = Me.TextSource1.Text

        ' Holding Control while clicking OK saves without compiling and still bumps the version
        ' and edit stamp.
        If Not (Control.ModifierKeys = Keys.Control) Then
            Dim Results As System.CodeDom.Compiler.CompilerResults = MetadataManager.ScriptManager.CompileScripts
            ' HasErrors ignores warnings, and only real errors are listed. Each row holds the
            ' error text, its line number and the file name without extension, so errors from any
            ' file in the result can appear.
            If Results.Errors.HasErrors Then
                Me.ListView1.Items.Clear()
                For Each item As System.CodeDom.Compiler.CompilerError In Results.Errors
                    If item.IsWarning = False Then
                        Dim ListItem As New System.Windows.Forms.ListViewItem(item.ErrorText)
                        ListItem.SubItems.Add(CStr(item.Line))
                        ListItem.SubItems.Add(IO.Path.GetFileNameWithoutExtension(item.FileName))
                        ListItem.Tag = item.Column
                        Me.ListView1.Items.Add(ListItem)
                    End If
                Next
                Script.SourceCode = oldSourceCode
                Me.DialogResult = Windows.Forms.DialogResult.None
            Else
                ' Version, date and user are stamped only after a clean compile; for example a
                ' script at version 3 becomes version 4.
                Script.Version += 1
                Script.LastEditDate = Now
                Script.LastEditUser = MetadataManager.ActFwk.CurrentUser.DisplayName
            End If
        Else
            Script.Version += 1
            Script.LastEditDate = Now
            Script.LastEditUser = MetadataManager.ActFwk.CurrentUser.DisplayName
        End If
    End Sub

    Private Sub lstErrors_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim skip As Integer = Convert.ToInt32(ListView1.SelectedItems(0).SubItems(1).Text)
        Me.TextSource1.MoveToLine(skip)
        Me.Editor.MoveToLine(skip)
    End Sub

    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        If MsgBox("Resetting will erase all of your code and replace it with a blank template.  Are you sure you want to continue?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            ' The template is chosen by screen first, then field, then the ACT default, and {0} is
            ' replaced with the script name. Only the editor text changes; Script.SourceCode is
            ' updated only when OK succeeds.
            If Not Script.Screen Is Nothing Then
                Me.TextSource1.Text = My.Resources.DefaultScript
                Me.TextSource1.Text = Me.TextSource1.Text.Replace("{0}", Script.Name)
            ElseIf Not Script.Field Is Nothing Then
                Me.TextSource1.Text = My.Resources.DefaultFieldExitScript
                Me.TextSource1.Text = Me.TextSource1.Text.Replace("{0}", Script.Name)
            Else
                Me.TextSource1.Text = My.Resources.DefaultACTScript
                Me.TextSource1.Text = Me.TextSource1.Text.Replace("{0}", Script.Name)
            End If
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click


        Dim frm As New ScriptEditorHelp
        ' A Control-click preloads the help form with the class source that matches the script's
        ' trigger event; a plain click opens it with its default content.
        If Control.ModifierKeys = Keys.Control Then
            If Script.TriggerEvent = Scripting.ScriptManager.Events.Screen Then
                frm.Value = My.Resources.ScriptClass
            ElseIf Script.TriggerEvent = Scripting.ScriptManager.Events.ExitField Then
                frm.Value = My.Resources.ScriptExitFieldClass
            Else
                frm.Value = My.Resources.ScriptACTClass
            End If
        End If
        frm.ShowDialog()
        ' ShowDialog does not dispose the form when it closes, so it is disposed explicitly.
        frm.Dispose()
    End Sub

    Private Sub btnSnippets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSnippets.Click
        Me.Editor.CodeSnippets()
    End Sub

    ''' <summary>
    ''' Counts ticks of the pulse so the animation can stop on its own.
    ''' </summary>
    Private TimerCounter As Integer = 0
    ''' <summary>
    ''' False at start, so the button first darkens by one step per channel per tick.
    ''' </summary>
    Private TimerUp As Boolean = False
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If TimerUp Then
            Me.btnSnippets.BackColor = Color.FromArgb(255, btnSnippets.BackColor.R + 1, btnSnippets.BackColor.G + 1, btnSnippets.BackColor.B + 1)
        Else
            Me.btnSnippets.BackColor = Color.FromArgb(255, btnSnippets.BackColor.R - 1, btnSnippets.BackColor.G - 1, btnSnippets.BackColor.B - 1)
        End If
        ' Direction flips above 250 or below 210. For example, red starting at 240 darkens for
        ' about 31 ticks to 209, then brightens again.
        If btnSnippets.BackColor.R > 250 Then
            TimerUp = False
        ElseIf btnSnippets.BackColor.R < 210 Then
            TimerUp = True
        End If
        TimerCounter += 1
        ' After 601 ticks the timer stops and the button returns to the standard control colour.
        If TimerCounter > 600 Then
            Timer1.Enabled = False
            Me.btnSnippets.BackColor = SystemColors.Control
        End If
    End Sub

    Private Sub treeFields_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles treeFields.DoubleClick
        Dim Node As Windows.Forms.TreeNode = treeFields.SelectedNode
        If Node Is Nothing OrElse Node.Tag Is Nothing Then Return
        ' The tag's exact type decides what is inserted: a field inserts its display name, a
        ' string inserts itself, and table nodes insert nothing.
        If Node.Tag.GetType Is GetType(Field) Then
            Dim FieldMD As WelvoVia.Designer.Field = DirectCast(Node.Tag, Field)
            TextSource1.Insert(FieldMD.DisplayName)
        ElseIf Node.Tag.GetType Is GetType(System.String) Then
            TextSource1.Insert(CStr(Node.Tag))
        End If

    End Sub
End Class
