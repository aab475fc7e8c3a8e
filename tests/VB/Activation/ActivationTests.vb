Imports System.IO

''' <summary>
''' The activation library's check (007) as the Designer runs it: its activation dialog asks the
''' licence server stand-in, which refuses; a wrong unlock code typed by hand is refused; with no
''' activation and no trial file the edition is "None". The library is reached by its type names,
''' as the Designer reaches it (its namespace WelvoVia.Activation is also a class of the dashboard,
''' which this test project references too).
''' </summary>
Public Class DesignerActivationTests

    ''' <summary>
    ''' The library is loaded by file path, and its objects are used as Object, so each member call
    ''' on them below is late-bound and resolved at run time.
    ''' </summary>
    Private Shared ReadOnly Library As Reflection.Assembly = Reflection.Assembly.LoadFrom(Path.Combine(AppContext.BaseDirectory, "WelvoVia.Activation.dll"))

    ''' <summary>The check as MetaDataManager.Activate sets it up for the Designer.</summary>
    Private Shared Function DesignerCheck() As Object
        ' The product name given here is also the folder name that ActivationFiles uses for the
        ' activation and trial files.
        Dim check As Object = Activator.CreateInstance(Library.GetType("WelvoVia.Activation.PrimaryActivation"), ActivationFiles.Product)
        check.ActivationFilename = ActivationFiles.ActivationName
        check.AddCode("k"c, "Standard")
        check.AddCode("m"c, "Express")
        Return check
    End Function

    Private Shared Function NewContactInfo() As Object
        Return Activator.CreateInstance(Library.GetType("WelvoVia.Activation.ContactInfo"))
    End Function

    ''' <summary>
    ''' Runs the check with the dialog shown; when the dialog opens, Steps drives it (after the
    ''' dialog is up), then the dialog is closed as the user's Close does.
    ''' </summary>
    Private Shared Function VerifyWithDialog(ByVal Steps As Action(Of Form), ByRef Messages As List(Of String)) As String
        Dim shown As Form = Nothing
        Dim failure As Exception = Nothing
        Dim result As String
        ' The callback ignores every form except the activation dialog; BeginInvoke delays Steps
        ' until the dialog's own message loop runs, which is after the dialog is up.
        Using d As New DialogDriver(Sub(f)
                                        If f.GetType.Name <> "ActivationDialog" Then Return
                                        shown = f
                                        f.BeginInvoke(Sub()
                                                          Try
                                                              Steps(f)
                                                          Catch ex As Exception
                                                              failure = ex
                                                          Finally
                                                              ' Cancel is set even when Steps fails, so the modal
                                                              ' dialog always closes and VerifyActivation returns
                                                              ' instead of hanging.
                                                              f.DialogResult = DialogResult.Cancel
                                                          End Try
                                                      End Sub)
                                    End Sub)
            result = CStr(DesignerCheck.VerifyActivation(True, True, "Standard", ActivationFiles.TrialName, NewContactInfo()))
            ' The driver's messages are the texts it recorded while it was active, and they are
            ' copied before the driver is disposed.
            Messages = d.Messages.ToList
        End Using
        If failure IsNot Nothing Then Throw New Exception("Driving the activation dialog failed", failure)
        ' If the dialog never opened, Steps never ran, so the test must fail here and not pass on
        ' an edition it got without the dialog.
        Assert.NotNull(shown)
        Return result
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal Name As String)
        CType(f.Controls.Find(Name, True)(0), Button).PerformClick()
    End Sub

    <Fact>
    Public Sub OnlineActivationShowsTheServiceRefusal()
        Using files As New ActivationFiles, server As New LicenceServerRun
            Dim messages As List(Of String) = Nothing
            Dim edition As String = VerifyWithDialog(Sub(f)
                                                         CType(f.Controls.Find("TabControl1", True)(0), TabControl).SelectedIndex = 1
                                                         f.Controls.Find("txtSerialNumber", True)(0).Text = "xk1234567"
                                                         Click(f, "btnNext")
                                                     End Sub, messages)
            Assert.Equal({"Your serial number could not be validated by the activation service.  Please make sure you typed it in correctly."}, messages)
            Assert.Equal("None", edition)
            ' Because the service refused the serial, none of the six activation files may exist
            ' afterwards.
            Assert.False(ActivationFiles.ActivationFiles.Any(Function(a) File.Exists(a)))
        End Using
    End Sub

    <Fact>
    Public Sub AWrongUnlockCodeIsRefused()
        ' No licence server is started here, because the manual unlock-code path is expected to
        ' refuse without asking the service.
        Using files As New ActivationFiles
            Dim messages As List(Of String) = Nothing
            Dim edition As String = VerifyWithDialog(Sub(f)
                                                         CType(f.Controls.Find("TabControl1", True)(0), TabControl).SelectedIndex = 1
                                                         f.Controls.Find("txtSerialNumber", True)(0).Text = "xk1234567"
                                                         Click(f, "btnManuallyActivate")
                                                         ' Pressing manual activation carries the serial
                                                         ' typed on the other tab over into txtSN.
                                                         Assert.Equal("xk1234567", f.Controls.Find("txtSN", True)(0).Text)
                                                         f.Controls.Find("txtUnlockCode", True)(0).Text = "WRONG-CODE"
                                                         Click(f, "btnNext")
                                                     End Sub, messages)
            Assert.Equal({"Your serial number and unlock code do not match.  Please make sure you typed it in correctly."}, messages)
            Assert.Equal("None", edition)
            Assert.False(ActivationFiles.ActivationFiles.Any(Function(a) File.Exists(a)))
        End Using
    End Sub

    <Fact>
    Public Sub WithNoActivationAndNoTrialFileTheEditionIsNone()
        Using files As New ActivationFiles
            ' Here both flags are False and no DialogDriver is active, unlike VerifyWithDialog,
            ' which passes True for both.
            Assert.Equal("None", DesignerCheck.VerifyActivation(False, False, "Standard", ActivationFiles.TrialName, NewContactInfo()))
            Assert.Equal("None", DesignerCheck.CheckActivationBypass("Standard"))
            Assert.Equal("", DesignerCheck.GetSerialNumber())
        End Using
    End Sub

    <Fact>
    Public Sub AStoredSerialWhoseUnlockCodeDoesNotVerifyGivesNoEdition()
        Using files As New ActivationFiles
            ' The folder may not exist on a fresh machine, and WriteAllText does not create it.
            Directory.CreateDirectory(Path.GetDirectoryName(ActivationFiles.ActivationFiles(0)))
            File.WriteAllText(ActivationFiles.ActivationFiles(0), "xk1234567*WRONG-CODE")
            Assert.Equal("None", DesignerCheck.VerifyActivation(False, False, "Standard", ActivationFiles.TrialName, NewContactInfo()))
            ' The stored text is read up to the asterisk: "xk1234567*WRONG-CODE" gives the serial
            ' "xk1234567", even though the code does not verify and the edition stays "None".
            Assert.Equal("xk1234567", DesignerCheck.GetSerialNumber())
        End Using
    End Sub

End Class
