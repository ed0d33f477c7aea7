Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Melvevan.Libraries.VelviTia.Licensing
Imports Obmeno
Imports Obmeno.Core.Settings
Imports Xunit

''' <summary>
''' The settings screens: saved servers tested, added, kept encrypted and removed (D13), the folder
''' browser through the locations proxy (D14), licensing against the refusing licence server (D16),
''' the e-mail settings' test message (D17), the pre/post task list (D18); 001's error and about boxes.
''' </summary>
<Collection("PoolScreens")>
Public Class SettingsScreensTests
    ''' <summary>
    ''' Shared fixture of the "PoolScreens" collection; its Root folder holds the files these tests
    ''' create.
    ''' </summary>
    Private ReadOnly m_oEnv As PoolScreens

    Public Sub New(oEnv As PoolScreens)
        m_oEnv = oEnv
    End Sub

    ''' <summary>
    ''' Runs the action on a UI thread of its own; each modal dialog it opens is handed once to
    ''' aDialog, then answered with its default button.
    ''' </summary>
    Private Shared Sub OnUI(aAction As Action, Optional aDialog As Action(Of Form) = Nothing)
        ' An exception on the worker thread is caught and kept, then rethrown on the test thread,
        ' so a failed Assert fails the test instead of going unhandled on the worker thread.
        Dim oError As Exception = Nothing
        Dim oThread As New Thread(Sub()
                                      Dim oSeen As New HashSet(Of Form)
                                      ' A Windows Forms timer ticks only while messages are pumped
                                      ' on this thread. That happens while a modal dialog opened
                                      ' by aAction runs its own loop, which is exactly when
                                      ' dialogs need answering.
                                      Dim oTimer As New System.Windows.Forms.Timer With {.Interval = 200}
                                      AddHandler oTimer.Tick, Sub()
                                                                  ' oSeen.Add returns False for a form already
                                                                  ' handled, so each modal form reaches aDialog only
                                                                  ' once. ToList takes a snapshot because closing
                                                                  ' forms changes Application.OpenForms.
                                                                  For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal AndAlso oSeen.Add(x)).ToList()
                                                                      aDialog?.Invoke(f)
                                                                      ' In VB's single-line form, Else belongs to the
                                                                      ' inner If. A visible form is therefore accepted
                                                                      ' through its AcceptButton, or closed if it has
                                                                      ' none, while a form aDialog already hid or closed
                                                                      ' is left alone.
                                                                      If f.Visible Then If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.Close()
                                                                  Next
                                                              End Sub
                                      oTimer.Start()
                                      Try
                                          aAction()
                                      Catch ex As Exception
                                          oError = ex
                                      End Try
                                      ' Reached whether aAction threw or not, because the Try
                                      ' catches every exception.
                                      oTimer.Dispose()
                                  End Sub)
        ' Windows Forms controls need a single-threaded apartment, so the apartment state is set
        ' before the thread starts.
        oThread.SetApartmentState(ApartmentState.STA)
        oThread.Start()
        ' Join blocks the test until the action and every dialog it opened have finished.
        oThread.Join()
        If oError IsNot Nothing Then Throw New Exception(oError.Message, oError)
    End Sub

    ''' <summary>
    ''' Every text a dialog shows.
    ''' </summary>
    Private Shared Function Texts(c As Control) As String
        ' Each control's own text comes first, then the text of its children, recursively and
        ' separated by line feeds, so one string holds everything a dialog shows.
        Return c.Text & vbLf & String.Join(vbLf, c.Controls.Cast(Of Control)().Select(Function(x) Texts(x)))
    End Function

    <Fact>
    Public Sub SavedServersAreTestedAddedFromThePoolKeptEncryptedAndRemoved()
        ' The live list in the settings, so servers added here are the ones the control lists and
        ' tests.
        Dim oServers = ObmenoCoreSettings.Instance.SavedServers
        Dim oWrong As New SavedServer With {.Description = "Wrong password", .Server = PoolScreens.Host, .Port = PoolScreens.PoolPort, .Username = PoolScreens.User, .Password = "wrong"}
        ' The .invalid top-level domain is reserved and never resolves, so this server always
        ' fails at name lookup.
        Dim oUnknown As New SavedServer With {.Description = "Unknown host", .Server = "nohost.invalid", .Port = PoolScreens.PoolPort, .Username = PoolScreens.User, .Password = PoolScreens.Password}
        oServers.AddRange({oWrong, oUnknown})
        Dim sPool As String = Nothing

        OnUI(Sub()
                 Using oForm As New Form, uc As New ucSavedServers
                     oForm.Controls.Add(uc)
                     oForm.Show()
                     uc.Initialize()
                     ' After a test, Version holds the error text of a failed contact, so the wait
                     ' ends once both servers have been tried.
                     Assert.True(PoolScreens.WaitFor(Function() oWrong.Version IsNot Nothing AndAlso oUnknown.Version IsNot Nothing))
                     Assert.Contains("SESSION_AUTHENTICATION_FAILED", oWrong.Version)
                     Assert.Contains("nohost.invalid", oUnknown.Version)
                     Assert.False(oWrong.LastContacted.HasValue OrElse oUnknown.LastContacted.HasValue)

                     ' Added while a row is selected: the editor starts empty and reads the pool.
                     uc.olvSavedServers.SelectedObject = oWrong
                     PoolScreens.Member(uc, "kbtnAdd_Click", Nothing, Nothing)
                     ' Four is the one server already saved, the two added above, and the one the
                     ' dialog handler adds.
                     Assert.Equal(4, oServers.Count)
                     ' The selected row was not edited by the Add dialog: its password is still
                     ' "wrong".
                     Assert.Equal("wrong", oWrong.Password)

                     For Each oServer In {oWrong, oUnknown}
                         uc.olvSavedServers.SelectedObject = oServer
                         PoolScreens.Member(uc, "kbtnRemove_Click", Nothing, Nothing)
                     Next
                     ' Removing the two test servers leaves the server that was saved before and
                     ' the one just added.
                     Assert.Equal(2, oServers.Count)
                 End Using
             End Sub,
             Sub(f)
                 ' Only the server editor is filled in; any other modal dialog is answered by
                 ' OnUI's default button.
                 If TypeOf f Is frmSavedServerEdit Then
                     PoolScreens.Member(f, "txtSelectionName").Text = "Added"
                     PoolScreens.Member(f, "txtServer").Text = PoolScreens.Host
                     PoolScreens.Member(f, "nudPort").Value = PoolScreens.PoolPort
                     PoolScreens.Member(f, "txtPassword").Text = PoolScreens.Password
                     ' Calls the editor's private page-initialize handler, which connects to the
                     ' pool and fills the pool name, host and version boxes that are read next.
                     PoolScreens.Member(f, "wpConnected_Initialize", Nothing, Nothing)
                     sPool = String.Join("|", {"txtPoolName", "ktxtHostName", "ktxtVersion"}.Select(Function(n) PoolScreens.Member(f, n).Text))
                     ' The licensing wizard's Finished handler adds the server, which brings the
                     ' list to four.
                     PoolScreens.Member(f, "wzLicensing_Finished", Nothing, EventArgs.Empty)
                     f.Close()
                 End If
             End Sub)

        Assert.Equal("Sample Pool|xs-sample-1  [Simulated CPU @ 2.40GHz]|Base Pack, version 8.0.0", sPool)
        ' The added server was saved with its password encrypted.
        Assert.DoesNotContain(PoolScreens.Password, File.ReadAllText(ObmenoCoreSettings.SettingsFile))
        ' Reloading from disk proves that the encrypted password is decrypted back to the
        ' original.
        ObmenoCoreSettings.ReloadSettings()
        Dim oAdded = ObmenoCoreSettings.Instance.SavedServers.Single(Function(s) s.Description = "Added")
        Assert.Equal(PoolScreens.Password, oAdded.Password)
        ' Cleanup, saved again so later tests see the saved-server list without the added entry.
        ObmenoCoreSettings.Instance.SavedServers.Remove(oAdded)
        ObmenoCoreSettings.Instance.Save()
    End Sub

    <Fact>
    Public Sub TheRemoteFolderBrowserListsFoldersAndBackupsThroughTheLocationsProxy()
        Dim sFolder = Path.Combine(m_oEnv.Root, "browse")
        ' Besides the .xva and the .txt file, the browsed folder holds one subfolder, which itself
        ' holds "deeper".
        Directory.CreateDirectory(Path.Combine(sFolder, "inner", "deeper"))
        File.WriteAllText(Path.Combine(sFolder, "backup.xva"), "x")
        File.WriteAllText(Path.Combine(sFolder, "notes.txt"), "x")
        Dim lNames As List(Of String) = Nothing

        OnUI(Sub()
                 Using frm As New frmRemoteFolderBrowser
                     frm.Initialize(Nothing, sFolder, False, False)
                     frm.Show()
                     Dim lv = frm.ucSSHBrowser.lvBrowse
                     ' Two items: the subfolder and the backup. The .txt file is left out of the
                     ' list, as the final check on the names shows.
                     Assert.True(PoolScreens.WaitFor(Function() lv.Items.Count = 2))
                     lNames = lv.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToList()
                     lv.Items(0).Selected = True
                     ' Double-clicking the selected folder opens it, so the list then holds only
                     ' "deeper".
                     PoolScreens.Member(frm.ucSSHBrowser, "lvBrowse_MouseDoubleClick", Nothing, Nothing)
                     Assert.True(PoolScreens.WaitFor(Function() lv.Items.Count = 1 AndAlso lv.Items(0).Text = "deeper"))
                 End Using
             End Sub)

        Assert.Equal({"inner", "backup.xva"}, lNames)
    End Sub

    <Fact>
    Public Sub TheFolderBrowserOpenedWithoutAPathBrowsesAParentCrumbByItsAbsolutePath()
        Dim sFolder = Path.Combine(m_oEnv.Root, "crumbs", "inner")
        Directory.CreateDirectory(sFolder)
        Dim lSteps As New List(Of String)
        Dim sStep = sFolder
        ' Builds the chain of folders from the root down to sFolder. GetDirectoryName returns
        ' Nothing at the root, which ends the loop, and Insert(0) puts the root first; for "/a/b"
        ' the chain is "/", "/a", "/a/b".
        While sStep IsNot Nothing
            lSteps.Insert(0, sStep)
            sStep = Path.GetDirectoryName(sStep)
        End While

        ' Opened as a new job's wizard opens it before a location is entered (no path, no limit):
        ' from the drives down to the folder, then up one crumb. (Its listings end on the UI thread.)
        PoolScreens.OnUIThread(
            Sub()
                Using frm As New frmRemoteFolderBrowser
                    frm.Initialize(Nothing, "", False, True)
                    frm.Show()
                    Dim lv = frm.ucSSHBrowser.lvBrowse
                    For Each s In lSteps
                        Dim oItem As ListViewItem = Nothing
                        ' Waits until the step's item is listed and m_bPopulating is false, so the
                        ' double-click does not land on a list that is still being filled.
                        Assert.True(PoolScreens.WaitFor(Function()
                                                            oItem = lv.Items.Cast(Of ListViewItem)().FirstOrDefault(Function(i) CType(i.Tag, Obmeno.Core.LocationBrowsing.BasicFileInfo).FullName = s)
                                                            Return oItem IsNot Nothing AndAlso Not CBool(PoolScreens.Member(frm.ucSSHBrowser, "m_bPopulating"))
                                                        End Function, 20), s)
                        oItem.Selected = True
                        PoolScreens.Member(frm.ucSSHBrowser, "lvBrowse_MouseDoubleClick", Nothing, Nothing)
                        ' Each double-click must move SelectedPath to that step before the next
                        ' step is looked for.
                        Assert.True(PoolScreens.WaitFor(Function() frm.ucSSHBrowser.SelectedPath = s, 20), s)
                    Next
                    Assert.True(PoolScreens.WaitFor(Function() Not CBool(PoolScreens.Member(frm.ucSSHBrowser, "m_bPopulating")), 20))
                    Dim kbc = CType(PoolScreens.Member(frm.ucSSHBrowser, "kbcPath"), ComponentFactory.Krypton.Toolkit.KryptonBreadCrumb)
                    ' Selecting the current crumb's parent in the breadcrumb browses to that
                    ' parent by its full path.
                    kbc.SelectedItem = kbc.SelectedItem.Parent
                    ' The result of this wait is not checked; the Assert that follows reports a
                    ' wrong path.
                    PoolScreens.WaitFor(Function() frm.ucSSHBrowser.SelectedPath <> sFolder, 20)
                    Assert.Equal(Path.GetDirectoryName(sFolder), frm.ucSSHBrowser.SelectedPath)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub TheRefusingLicenceServerGrantsNothingAndTheProgramStaysUnlicensed()
        ' A free port, so the refusing licence server does not clash with anything already
        ' listening.
        Dim iPort = PoolScreens.FreePort()
        Dim lDialogs As New List(Of String)
        Using oServer = LicenceServerStandIn.RefusingLicenceServer.Start(iPort)
            OnUI(Sub()
                     Using frm As New frmLicensing
                         frm.Show()
                         ' The licence server of this test, where the program's LicensingURL names one.
                         GetType(frmLicensing).GetField("m_oLicMan", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(frm, New LicensingManager("localhost", iPort, Nothing))
                         ' The serial is typed in again before every action, so each of the four
                         ' runs with "SER-1".
                         For Each sLink In {"klblCheck_LinkClicked", "lnkAuth_LinkClicked", "klblReset_LinkClicked", "lnklblDeactivate_LinkClicked"}
                             frm.txtSerNo.Text = "SER-1"
                             PoolScreens.Member(frm, sLink, Nothing, Nothing)
                         Next
                         ' With no licence granted, the deactivate link stays disabled.
                         Assert.False(PoolScreens.Member(frm, "lnklblDeactivate").Enabled)
                     End Using
                     Using frmMain As New frmObmeno
                         ' The main form's title shows the unlicensed state.
                         Assert.Contains("[Not Licensed]", frmMain.Text)
                     End Using
                 End Sub, Sub(f) lDialogs.Add(Texts(f)))
            ' Three of the four actions asked the server for this serial's licence info.
            Assert.Equal(3, oServer.Requests.Where(Function(r) r = "/licensing/licenseinfo/?ser=SER-1").Count())
        End Using

        ' One dialog per action, in the order they ran; the first three carry the no-licence
        ' message for the serial.
        Assert.Equal(4, lDialogs.Count)
        Assert.Contains("Incorrect Serial Number", lDialogs(0))
        Assert.Contains("Activation Error", lDialogs(1))
        Assert.All(lDialogs.Take(3), Sub(d) Assert.Contains(LicensingManager.NoLicenseMessage("SER-1"), d))
        Assert.Contains("No Licenses", lDialogs(2))
        Assert.Contains("deactivatelicense is not granted", lDialogs(3))
        Assert.Equal(LegacyLicensingHelper.LicenseMode.None, LegacyLicensingHelper.GetLicensedMode)
        ' No licence file exists for any allowable product code after the refusals.
        Assert.All(LegacyLicensingHelper.AllowableProductCodes, Sub(c) Assert.False(File.Exists(LicensingManager.GetFullLicenseFileName(c))))
    End Sub

    <Fact>
    Public Sub TheJobEmailSettingsTakeTheDefaultsAndTheTestMessageArrives()
        Dim sFolder = Path.Combine(m_oEnv.Root, "mail")
        ' Started with port 0; the drop's actual port is read back from oMail.Port.
        Using oMail = SmtpStandIn.MailDrop.Start(0, sFolder)
            ' The defaults are set before the control loads them through its defaults buttons.
            With Global.My.MySettings.Default
                .DefaultSMTPServer = "localhost"
                .DefaultEmailPort = oMail.Port
                .DefaultFromAddress = "obmeno@example.com"
                .DefaultPrimaryRecipient = "admin@example.com"
            End With
            OnUI(Sub()
                     Using oForm As New Form, uc As New ucJobEmailSettings
                         oForm.Controls.Add(uc)
                         oForm.Show()
                         uc.SendEmails = True
                         PoolScreens.Member(uc, "cmdLoadDefaults_Click", Nothing, Nothing)
                         PoolScreens.Member(uc.EmailSettings, "kbtnDefaults_Click", Nothing, Nothing)
                         ' The loaded values must match the defaults: the primary recipient, the
                         ' SMTP server and the mail drop's port.
                         Assert.Equal({"admin@example.com", "localhost", oMail.Port.ToString()}, {uc.PrimaryEmailAddress, uc.EmailSettings.SMTPServer, uc.EmailSettings.Port.ToString()})
                         Assert.True(uc.ValidateSettings())
                         PoolScreens.Member(uc.EmailSettings, "kbtnTestEmail_Click", Nothing, Nothing)
                     End Using
                 End Sub,
                 Sub(f)
                     ' The test message's recipient, asked for in an input box.
                     For Each oBox In f.Controls.OfType(Of TextBox)()
                         oBox.Text = "tester@example.com"
                     Next
                 End Sub)
            ' The drop must hold exactly one message file: the test message.
            Dim sMessage = File.ReadAllText(Directory.GetFiles(sFolder).Single())
            Assert.Contains("To: tester@example.com", sMessage)
            Assert.Contains("Subject: Obmeno Test Email", sMessage)
        End Using
    End Sub

    <Fact>
    Public Sub TasksAreAddedEditedOrderedCleanedAndExecuted()
        Dim sScript = Path.Combine(m_oEnv.Root, "task.sh")
        ' The script writes its first argument to sScript & ".out", so the file shows which
        ' arguments the task was run with.
        File.WriteAllText(sScript, "#!/bin/sh" & vbLf & "echo ""$1"" > """ & sScript & ".out""" & vbLf)
        Process.Start(New ProcessStartInfo("chmod", "+x """ & sScript & """") With {.UseShellExecute = False}).WaitForExit()
        Dim sMissing = Path.Combine(m_oEnv.Root, "missing.sh")
        ' One edit per process dialog, used in the order the dialogs open: the first fills in the
        ' task for Add, the second changes its arguments for Edit. Dequeue throws if more dialogs
        ' open than there are edits.
        Dim aEdits As New Queue(Of Action(Of frmProcess))({
            Sub(p)
                p.ProcessPath = sScript
                p.Arguments = "added"
                p.WorkingFolder = m_oEnv.Root
            End Sub,
            Sub(p) p.Arguments = "edited"})
        Dim lProcesses As List(Of String) = Nothing

        OnUI(Sub()
                 Using oForm As New Form, uc As New ucTaskList
                     oForm.Controls.Add(uc)
                     oForm.Show()
                     ' The missing script is entered as path*arguments*folder*False.
                     uc.Processes = New List(Of String) From {sMissing & "*x*" & m_oEnv.Root & "*False"}
                     uc.tsbAdd.PerformClick()
                     ' Add appended the new task as row 1; it is edited there, then moved up to
                     ' row 0.
                     uc.lvTasks.Items(1).Selected = True
                     uc.tsEdit.PerformClick()
                     uc.tsUp.PerformClick()
                     Assert.Equal(sScript & "*edited*" & m_oEnv.Root & "*True", uc.Processes(0))
                     ' Removes the entry whose script does not exist, leaving only the edited
                     ' task.
                     uc.tsCLeanInvalid.PerformClick()
                     lProcesses = uc.Processes
                     uc.lvTasks.Items(0).Selected = True
                     ' Runs the selected task; the wait succeeds once its output file exists.
                     uc.tsbExecute.PerformClick()
                     Assert.True(PoolScreens.WaitFor(Function() File.Exists(sScript & ".out"), 20))
                 End Using
             End Sub,
             Sub(f)
                 If TypeOf f Is frmProcess Then
                     aEdits.Dequeue()(DirectCast(f, frmProcess))
                     ' Clicks the dialog's private OK button so the edit is kept; OnUI's default
                     ' answer is not relied on here.
                     PoolScreens.Member(f, "OK_Button").PerformClick()
                 End If
             End Sub)

        Assert.Equal({sScript & "*edited*" & m_oEnv.Root & "*True"}, lProcesses)
        Assert.Equal("edited", File.ReadAllText(sScript & ".out").Trim())
    End Sub

    <Fact>
    Public Sub TheErrorHandlerShowsTheErrorDialogAndTheAboutBoxShowsTheSystem()
        Dim lDialogs As New List(Of String)
        OnUI(Sub()
                 Try
                     Throw New InvalidOperationException("Broken on purpose")
                 Catch ex As Exception
                     ' The error dialog opens modally and is recorded by the dialog handler with
                     ' its type name.
                     DialogProxy.ShowError(ex)
                 End Try
                 Using frm As New Melvevan.Libraries.VelviTia.UI.frmAbout
                     frm.Show()
                     ' The about box's info label includes the operating system's version string.
                     Assert.Contains(Environment.OSVersion.VersionString, PoolScreens.Member(frm, "lblInfo").Text)
                 End Using
             End Sub, Sub(f) lDialogs.Add(f.GetType().Name & Texts(f)))
        ' Single() means exactly one modal dialog opened. The about box was shown with Show, not
        ' as a modal dialog, so it is not recorded.
        Assert.StartsWith("frmError", lDialogs.Single())
        Assert.Contains("Broken on purpose", lDialogs.Single())
    End Sub
End Class
