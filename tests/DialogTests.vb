Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class DialogTests

    <Fact>
    Public Sub SynchronisationDialog_RunsBothSynchronisationsToTheEnd_AndListsTheIncompleteAppointments()
        TestHost.Run(Sub()
                         ' An appointment with an empty client number gives the synchronisation an
                         ' incomplete item to list in its error view. The planning items are
                         ' cleared first, so the planning appointment checked below has to come
                         ' from this run.
                         TestHost.NewEurekaAppointment("Sans client pour le dialogue", Date.Today.AddDays(5).AddHours(9), "", "VIS")
                         OutlookUtils.ClearTachesAppointementItems()

                         ' The click opens the dialog while the run goes on. WaitUntil polls, with
                         ' 120 passed as its limit, until btnCancel is disabled, which marks the
                         ' end of the run.
                         TestHost.Host.Click("BtnSynchronization")
                         Dim dialog = TestHost.OpenForm(Of DialogSynchronization)()
                         TestHost.WaitUntil(Function() Not dialog.btnCancel.Enabled, 120)

                         ' A finished run shows the success message with the bar at 100. It lists
                         ' the incomplete appointment by subject in the second column and creates
                         ' the planning appointment.
                         Assert.Equal(Messages.txtMsgSynchSucceded, dialog.lblProgressionDetails.Text)
                         Assert.Equal(100, dialog.ProgressBar1.Value)
                         Assert.Contains(dialog.lstViewErrors.Items.Cast(Of ListViewItem)(), Function(i) i.SubItems(1).Text = "Sans client pour le dialogue")
                         Assert.Contains(TestHost.Folder("Calendrier/Eurêka.Planning").Items.Cast(Of Outlook.AppointmentItem)(), Function(i) i.Subject = "Câblage du bâtiment B")
                         dialog.btnClose.PerformClick()
                         ' OpenForm returns Nothing once no DialogSynchronization is open, so this
                         ' checks that Close really closed it.
                         Assert.Null(TestHost.OpenForm(Of DialogSynchronization)())
                     End Sub)
    End Sub

    <Fact>
    Public Sub SynchronisationDialog_CannotBeClosedWhileRunning_CancelSkipsThePlanning_AndAnErrorEndsItAsAFailure()
        TestHost.Run(Sub()
                         ' The UI context is captured here so the progress handler can reach the
                         ' dialog through ui.Send, which runs the delegate on that context and
                         ' waits for it to finish.
                         Dim ui = Threading.SynchronizationContext.Current
                         ' It starts True, so the later assertion fails unless the handler both
                         ' ran and found the dialog still open after Close.
                         Dim closedWhileRunning As Boolean = True
                         Dim cancelled As Boolean = False
                         ' The cancelled flag limits the handler to the first progress report;
                         ' every later report returns at once.
                         Dim cancelOnce As Synchro.OnProgressEventHandler = Sub(phase, percentage, index, count)
                                                                                If cancelled Then Return
                                                                                cancelled = True
                                                                                ui.Send(Sub(state)
                                                                                            Dim running = TestHost.OpenForm(Of DialogSynchronization)()
                                                                                            ' Closing during a run must be refused. The form is
                                                                                            ' looked up again right after Close, and finding it
                                                                                            ' still open sets closedWhileRunning to False.
                                                                                            running.Close()
                                                                                            closedWhileRunning = TestHost.OpenForm(Of DialogSynchronization)() Is Nothing
                                                                                            ' Cancel is pressed after the first progress report.
                                                                                            ' The run must then end with the failure message and
                                                                                            ' without creating the planning appointment.
                                                                                            running.btnCancel.PerformClick()
                                                                                        End Sub, Nothing)
                                                                            End Sub
                         Dim thrown As Boolean = False
                         ' Throwing from inside a progress handler, only on the first report,
                         ' simulates a fault in mid-run.
                         Dim throwOnce As Synchro.OnProgressEventHandler = Sub(phase, percentage, index, count)
                                                                               If Not thrown Then thrown = True : Throw New InvalidOperationException("Panne pendant la synchronisation")
                                                                           End Sub
                         ' The planning items are cleared so that the DoesNotContain check below
                         ' can only pass if the cancelled run skipped the planning.
                         OutlookUtils.ClearTachesAppointementItems()
                         ' OnProgress is a shared event, so the Finally removes both handlers even
                         ' when an assertion fails; otherwise a leftover handler would fire in
                         ' later tests.
                         Try
                             AddHandler Synchro.OnProgress, cancelOnce
                             TestHost.Host.Click("BtnSynchronization")
                             Dim dialog = TestHost.OpenForm(Of DialogSynchronization)()
                             ' No limit is passed here; the run has ended once btnClose becomes
                             ' enabled.
                             TestHost.WaitUntil(Function() dialog.btnClose.Enabled)
                             Assert.True(cancelled)
                             Assert.False(closedWhileRunning)
                             Assert.Equal(Messages.txtMsgSynchFailed, dialog.lblProgressionDetails.Text)
                             Assert.DoesNotContain(TestHost.Folder("Calendrier/Eurêka.Planning").Items.Cast(Of Outlook.AppointmentItem)(), Function(i) i.Subject = "Câblage du bâtiment B")
                             dialog.btnClose.PerformClick()
                             ' The cancelling handler is detached before the second run so that
                             ' only throwOnce is attached to OnProgress during it.
                             RemoveHandler Synchro.OnProgress, cancelOnce

                             AddHandler Synchro.OnProgress, throwOnce
                             TestHost.Host.Click("BtnSynchronization")
                             dialog = TestHost.OpenForm(Of DialogSynchronization)()
                             TestHost.WaitUntil(Function() dialog.btnClose.Enabled)
                             Assert.Equal(Messages.txtMsgSynchFailed, dialog.lblProgressionDetails.Text)
                             ' The exception's message must become the last logged error, so the
                             ' failure is recorded and not only shown as the status text.
                             Assert.Equal("Panne pendant la synchronisation", LogManager.GetInstance().GetLastErrorMessage())
                             dialog.btnClose.PerformClick()
                             Assert.Null(TestHost.OpenForm(Of DialogSynchronization)())
                         Finally
                             RemoveHandler Synchro.OnProgress, cancelOnce
                             RemoveHandler Synchro.OnProgress, throwOnce
                         End Try
                     End Sub)
    End Sub

    <Fact>
    Public Sub ParametersDialog_LoadsTestsAndSavesTheSettings_AndStartsAndStopsTheWorker()
        TestHost.Run(Sub()
                         ' The settings singleton is held so the update interval can be set
                         ' directly. The Finally restores online mode and the demo credentials and
                         ' logs in again, so later tests start from the same state.
                         Dim settings = SettingsManager.GetInstance()
                         Try
                             TestHost.Host.Click("BtnParameter")
                             Dim dialog = TestHost.OpenForm(Of DialogParameter)()
                             ' On opening, the dialog shows the stored settings, with the password
                             ' shown in plain text as demo.
                             Assert.Equal("127.0.0.1", dialog.txtHost.Text)
                             Assert.Equal(TestHost.ErpPort, dialog.txtPort.Text)
                             Assert.Equal("demo", dialog.txtUser.Text)
                             Assert.Equal("demo", dialog.txtPassword.Text)

                             ' A host with a space in it fails before any connection is tried; the
                             ' test expects the URL error to be the last message shown.
                             dialog.txtHost.Text = "bad host"
                             dialog.btnTest.PerformClick()
                             Assert.Equal(Messages.txtErrUrl, TestHost.Shown.Last())
                             dialog.txtHost.Text = "127.0.0.1"

                             dialog.txtPassword.Text = "faux"
                             dialog.btnTest.PerformClick()
                             ' If() falls back to the generic connection error only when no error
                             ' was logged. So the message shown is the last logged error whenever
                             ' one exists.
                             Assert.Equal(If(LogManager.GetInstance().GetLastErrorMessage(), Messages.txtErrConnection), TestHost.Shown.Last())

                             dialog.txtUser.Text = "crm"
                             dialog.txtPassword.Text = "crm"
                             dialog.btnTest.PerformClick()
                             Assert.Equal(Messages.txtMsgConnectionSucceded, TestHost.Shown.Last())
                             ' The tabs and options shown depend on the user who logged in: the
                             ' crm user gets two tabs and no move option, while demo gets five
                             ' tabs.
                             Assert.Equal({"Connexion", "Courrier"}, dialog.tabControl.TabPages.Cast(Of TabPage)().Select(Function(p) p.Text).ToArray())
                             Assert.False(dialog.chkEmailsMoveAfterSaveInEureka.Checked)

                             dialog.txtUser.Text = "demo"
                             dialog.txtPassword.Text = "demo"
                             dialog.btnTest.PerformClick()
                             Assert.Equal(Messages.txtMsgConnectionSucceded, TestHost.Shown.Last())
                             Assert.Equal(5, dialog.tabControl.TabPages.Count)
                             Assert.True(dialog.chkEmailsMoveAfterSaveInEureka.Checked)
                             Assert.Equal("Sauvegardés dans Eurêka", dialog.txtEmailsDossier.Text)

                             ' Offline, the started worker only waits, so this starts and stops it without a synchronisation.
                             TestHost.App.Session.ExchangeConnectionMode = Outlook.OlExchangeConnectionMode.olOffline
                             ' The interval is set to zero before starting. Selecting Démarré must
                             ' start the shared worker and Arrêté must stop it again.
                             settings.UpdateInterval = 0
                             dialog.lstBoxSynchAuto.SelectedItem = "Démarré"
                             Assert.True(ThreadUtils.Instance.IsRunning())
                             dialog.lstBoxSynchAuto.SelectedItem = "Arrêté"
                             Assert.False(ThreadUtils.Instance.IsRunning())

                             ' These indices map to the saved values checked below: index 0 of the
                             ' actions list gives synch15Days, and index 1 of the update list
                             ' gives 300. That 300 replaces the 0 set directly just before.
                             dialog.lstBoxActionsInterval.SelectedIndex = 0
                             dialog.lstBoxInteralleMaj.SelectedIndex = 1
                             dialog.btnOK.PerformClick()
                             Assert.Null(TestHost.OpenForm(Of DialogParameter)())

                             ' The file is read back from disk. The password must not be stored as
                             ' typed; it is Base64 text that CryptTools.DecryptAES turns back into
                             ' demo.
                             Dim saved = FileTools.Load(Of UserSettingsData)("settings.json")
                             Assert.NotEqual("demo", saved.Password)
                             Assert.Equal("demo", CryptTools.DecryptAES(Convert.FromBase64String(saved.Password)))
                             Assert.Equal(TestHost.ErpPort, saved.Port)
                             Assert.Equal(SynchronizationRange.synch15Days, saved.SynchronizationRange)
                             Assert.Equal(300, saved.UpdateInterval)
                             ' The saved flags are the three features enabled for the demo user,
                             ' combined with Or.
                             Assert.Equal(SettingsFlags.CRM Or SettingsFlags.PlanningInterne Or SettingsFlags.ActionsCommerciales, saved.Flags)
                             Assert.True(saved.EmailsMoveAfterSaveInEureka)
                             Assert.Equal("Sauvegardés dans Eurêka", saved.EmailsMoveAfterSaveInEurekaFolder)

                             ' On reopening, the dialog shows the saved indices. Cancel then
                             ' closes it without another save.
                             TestHost.Host.Click("BtnParameter")
                             dialog = TestHost.OpenForm(Of DialogParameter)()
                             Assert.Equal(0, dialog.lstBoxActionsInterval.SelectedIndex)
                             Assert.Equal(1, dialog.lstBoxInteralleMaj.SelectedIndex)
                             dialog.btnCancel.PerformClick()
                         Finally
                             TestHost.App.Session.ExchangeConnectionMode = Outlook.OlExchangeConnectionMode.olOnline
                             TestHost.UseSettings("demo", "demo")
                             Synchro.LoginIfNotLogged(True)
                         End Try
                     End Sub)
    End Sub

    <Fact>
    Public Sub ErrorsAndLogDialogs_ListNewestFirst_AndEraseEmptiesThem()
        TestHost.Run(Sub()
                         Dim items = LogItemsManager.GetInstance()
                         ' Both logs are reset first, so the lists hold only the entries written
                         ' by this test.
                         items.ResetLog()
                         ' The older entry is logged first, yet the dialog must list the newer one
                         ' first, which shows that it sorts by the logged time.
                         items.Log("RDV ancien", New Date(2026, 1, 5, 9, 0, 0).ToString(), "VIS", "1001", "")
                         items.Log("RDV récent", New Date(2026, 3, 5, 9, 0, 0).ToString(), "VIS", "1001", "")
                         TestHost.Host.Click("BtnErrors")
                         Dim errors = TestHost.OpenForm(Of DialogErrors)()
                         Assert.Equal({"RDV récent", "RDV ancien"}, errors.lstViewErrors.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray())
                         ' Erase must empty both the list view and the manager's Logs array.
                         errors.btnErase.PerformClick()
                         Assert.Equal(0, errors.lstViewErrors.Items.Count)
                         Assert.Empty(items.Logs)
                         errors.btnClose.PerformClick()

                         Dim log = LogManager.GetInstance()
                         log.ResetLog()
                         log.Log(LogDataType.Error, False, Nothing, "premier")
                         ' Sleeping just over a second gives the two entries different times, so
                         ' the newest-first order cannot come from a tie.
                         Threading.Thread.Sleep(1100)
                         log.Log(LogDataType.Error, False, Nothing, "second")
                         Dim listed As String() = Nothing
                         Dim afterErase As Integer = -1
                         ' The callback is registered before the click, and it reads, erases and
                         ' closes while the dialog is open. Its results go into locals that are
                         ' checked only after the click returns.
                         TestHost.WhenOpen(Of DialogLog)(Sub(dialog)
                                                             listed = dialog.lstView.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text).ToArray()
                                                             dialog.btnErase.PerformClick()
                                                             afterErase = dialog.lstView.Items.Count
                                                             dialog.btnClose.PerformClick()
                                                         End Sub)
                         TestHost.Host.Click("BtnLogs")
                         Assert.Equal({"second", "premier"}, listed)
                         Assert.Equal(0, afterErase)
                         Assert.Empty(log.Logs)

                         ' Past 100 entries the oldest go, and the last entry is still the latest.
                         For i = 1 To 100
                             log.Log(LogDataType.Error, False, Nothing, "ancien")
                         Next
                         log.Log(LogDataType.Error, False, Nothing, "dernier")
                         Assert.Equal(100, log.Logs.Length)
                         Assert.Equal("dernier", log.GetLastLogMessage().Message)
                     End Sub)
    End Sub

End Class
