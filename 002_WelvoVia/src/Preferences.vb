''' <summary>
''' Stores four startup and refresh preferences and keeps each in step with a control on the form.
''' Each property setter stores its value and pushes it into its control, and each control's change
''' handler writes back through the same setter, so values flow both ways. The round trip ends
''' because controls raise change events only when their value actually changes. A refresh interval
''' of 0 means refreshing is off, and a startup dashboard of "Last" or empty means the last opened
''' one.
''' </summary>
Public Class Preferences

    Private _ShowGettingStartedWizard As Boolean
    Private _DashSavesPath As String
    Private _RefreshInterval As Integer
    Private _StartupDash As String

#Region " Public Properties "

    Public Property ShowGettingStartedWizard() As Boolean
        Get
            Return _ShowGettingStartedWizard
        End Get
        Set(ByVal newValue As Boolean)
            _ShowGettingStartedWizard = newValue
            chkGettingStarted.Checked = newValue
        End Set
    End Property


    Public Property DashSavesPath() As String
        Get
            Return _DashSavesPath
        End Get
        Set(ByVal newValue As String)
            _DashSavesPath = newValue
            txtDashSavesPath.Text = newValue
        End Set
    End Property

    Public Property RefreshInterval() As Integer
        Get
            Return _RefreshInterval
        End Get
        Set(ByVal newValue As Integer)
            _RefreshInterval = newValue
            txtRefreshInterval.Value = newValue
            ' Zero doubles as the disabled state, so the check box is ticked and the numeric box
            ' greyed out.
            If newValue = 0 Then
                chkDisableRefresh.Checked = True
                txtRefreshInterval.Enabled = False
            Else
                chkDisableRefresh.Checked = False
                txtRefreshInterval.Enabled = True
            End If
        End Set
    End Property

    Public Property StartupDash() As String
        Get
            Return _StartupDash
        End Get
        Set(ByVal newValue As String)
            _StartupDash = newValue
            ' For example, ticking the named option while its text box is empty yields StartupDash
            ' "", which lands here and switches the choice back to last opened. Clearing the text
            ' box raises TextChanged, which ignores empty text.
            If newValue = "Last" Or newValue = "" Then
                optLastOpenedDashboard.Checked = True
                txtNamedDashboard.Text = ""
                txtNamedDashboard.Enabled = False
            Else
                optNamedDashboard.Checked = True
                txtNamedDashboard.Text = newValue
                txtNamedDashboard.Enabled = True
            End If
        End Set
    End Property

#End Region

    Private Sub Preferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnBrowseSavedDashLocation_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBrowseSavedDashLocation.Click
        Using openFolder As New FolderBrowserDialog

        openFolder.SelectedPath = Me.txtDashSavesPath.Text
        ' Any result but Cancel takes the path; assigning the text raises TextChanged, which
        ' updates DashSavesPath.
        If openFolder.ShowDialog() <> DialogResult.Cancel Then
            txtDashSavesPath.Text = openFolder.SelectedPath
        End If
        End Using
    End Sub

    Private Sub btnSelectDash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelectDash.Click
        Using OpenDashboard As New OpenFileDialog

        OpenDashboard.InitialDirectory = txtDashSavesPath.Text
        If OpenDashboard.ShowDialog() <> DialogResult.Cancel Then
            ' The full file path becomes the named startup dashboard through TextChanged.
            Me.txtNamedDashboard.Text = OpenDashboard.FileName
        End If
        End Using
    End Sub

    Private Sub chkGettingStarted_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkGettingStarted.CheckedChanged
        ShowGettingStartedWizard = CType(sender, CheckBox).Checked
    End Sub

    Private Sub txtDashSavesPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDashSavesPath.TextChanged
        DashSavesPath = txtDashSavesPath.Text
    End Sub

    Private Sub txtRefreshInterval_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtRefreshInterval.ValueChanged
        RefreshInterval = CInt(txtRefreshInterval.Value)
    End Sub

    Private Sub chkDisableRefresh_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisableRefresh.CheckedChanged
        If chkDisableRefresh.Checked = True Then
            ' Unticking restores 15 rather than the earlier interval, which was already
            ' overwritten with 0.
            RefreshInterval = 0
        Else
            RefreshInterval = 15
        End If
    End Sub

    Private Sub optLastOpenedDashboard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optLastOpenedDashboard.CheckedChanged
        ' The radio button that loses its check also raises CheckedChanged, so only the newly
        ' checked one acts.
        If optLastOpenedDashboard.Checked = True Then _
            StartupDash = "Last"
    End Sub

    Private Sub optNamedDashboard_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optNamedDashboard.CheckedChanged
        If optNamedDashboard.Checked = True Then _
            StartupDash = txtNamedDashboard.Text
    End Sub

    Private Sub txtNamedDashboard_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtNamedDashboard.TextChanged
        ' Empty text is skipped so that clearing the box in the StartupDash setter does not
        ' reselect the named option.
        If txtNamedDashboard.Text <> "" Then
            StartupDash = txtNamedDashboard.Text
            optNamedDashboard.Checked = True
        End If
    End Sub
End Class
