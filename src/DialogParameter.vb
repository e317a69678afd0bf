' A settings dialog that copies values from the SettingsManager singleton into its tabs on load
' and writes them back in a single SetSettings call when OK is pressed. Which tabs appear depends
' on visibility flags in the settings, and these are re-read after a connection test. Selecting
' the tab at index 1 shows the background synchronization state, and changing the auto-sync list
' starts or stops that thread through ThreadUtils. List positions and display strings are turned
' into ranges and intervals in seconds, so the order in which Load fills the lists must match what
' BtnOk_Click decodes.
Imports Microsoft.Office.Interop.Outlook

Public Class DialogParameter

#Region "ATTRIBUTS"

#Region "Attributes internes"
    ''' <summary>
    ''' These display strings also act as match keys: UpdateState finds list indexes by this text,
    ''' and BtnOk_Click compares SelectedItem against it, so editing a string changes both.
    ''' </summary>
    Private ReadOnly Property cstStr15Jours As String = "les 15 prochains jours"
    Private ReadOnly Property cstStr3Mois As String = "les 3 prochains mois"
    Private ReadOnly Property cstStrTout As String = "Tout"
    Private ReadOnly Property cstStrDemarre As String = "Démarré"
    Private ReadOnly Property cstStrArrete As String = "Arrêté"
    Private ReadOnly Property cstStrUneMinute As String = "1 minute"
    Private ReadOnly Property cstStrCinqMinutes As String = "5 minutes"
    Private ReadOnly Property cstStrDixMinutes As String = "10 minutes"

#End Region

#End Region

#Region "FONCTIONS"

    ''' <summary>
    ''' Sets the auto-sync list to the matching item and starts or stops the shared thread. Setting
    ''' SelectedIndex can raise lstBoxSynchAuto_SelectedValueChanged, which calls back here with the
    ''' same state.
    ''' </summary>
    Private Sub UpdateState(isRunning As Boolean)
        If isRunning = True Then
            lstBoxSynchAuto.SelectedIndex = lstBoxSynchAuto.Items.IndexOf(cstStrDemarre)
            ThreadUtils.Instance.Run()
        ElseIf isRunning = False Then
            lstBoxSynchAuto.SelectedIndex = lstBoxSynchAuto.Items.IndexOf(cstStrArrete)
            ThreadUtils.Instance.Stop()
        End If
    End Sub

    ''' <summary>
    ''' All four optional pages are removed and then added back in a fixed order, so they always end
    ''' up as synchronization, actions, tasks, emails. TabControl_Selecting tests index 1, so this
    ''' order decides which page triggers its refresh.
    ''' </summary>
    Private Sub UpdateTabPagesVisibility()
        Dim settings As SettingsManager = SettingsManager.GetInstance()

        'Reset visibility
        tabControl.TabPages.Remove(tabTaches) 'tab Appointments
        tabControl.TabPages.Remove(tabActions) 'tab Tasks
        tabControl.TabPages.Remove(tabSynchronization) 'synchro tab
        tabControl.TabPages.Remove(tabEmails) 'mails tab

        'update the visibility
        If (settings.ActionsCommercialesVisible Or settings.PlanningInterneVisible) Then
            tabControl.TabPages.Add(tabSynchronization)
        End If
        If settings.ActionsCommercialesVisible Then
            tabControl.TabPages.Add(tabActions)
        End If
        If settings.PlanningInterneVisible Then
            tabControl.TabPages.Add(tabTaches)
        End If

        If settings.CRMVisible Then
            tabControl.TabPages.Add(tabEmails)
        End If

        ' Email fields are refreshed here because this method also runs after a connection test,
        ' not only on load.
        chkEmailsMoveAfterSaveInEureka.Checked = settings.EmailsMoveAfterSaveInEureka
        txtEmailsDossier.Text = settings.EmailsMoveAfterSaveInEurekaFolder

    End Sub

#Region "Evénements"
    Private Sub DialogParameter_Load() Handles Me.Load

        Dim settings = SettingsManager.GetInstance

        'Tab Connection
        txtUser.Text = settings.User
        txtPassword.Text = settings.Password
        txtHost.Text = settings.Host
        txtPort.Text = settings.Port
        txtMainLibrary.Text = settings.MainLibrary

        txtTachesAPPL.Text = settings.TachesAPPL
        txtTachesNDOS.Text = settings.TachesNDOS
        chkActionsSynchroniser.Checked = settings.ActionsSynchronize
        chkTachesSynchroniser.Checked = settings.TachesSynchronize
        chkEmailsMoveAfterSaveInEureka.Checked = settings.EmailsMoveAfterSaveInEureka

        ' This already fills the email folder text box, so the later assignment of the same value
        ' in Load repeats it.
        UpdateTabPagesVisibility()

        'Tab Planning
        'Intervale de synchro
        lstBoxActionsInterval.Items.AddRange({cstStr15Jours, cstStr3Mois, cstStrTout})
        lstBoxTachesIntervalle.Items.AddRange({cstStr15Jours, cstStr3Mois})
        txtTachesCalendrier.Text = OlFolders.TachesFolder
        txtActionsCalendrier.Text = OlFolders.AppointmentFolder

        'Emails
        txtEmailsDossier.Text = settings.EmailsMoveAfterSaveInEurekaFolder
        chkEmailsOpenAfterSaveInEureka.Checked = settings.EmailsOpenAfterSaveInEureka


        ' Case Else covers synchAll and any other value, which selects index 2, "Tout".
        Select Case settings.SynchronizationRange
            Case SynchronizationRange.synch15Days
                lstBoxActionsInterval.SelectedIndex = 0
            Case SynchronizationRange.synch3Months
                lstBoxActionsInterval.SelectedIndex = 1
            Case Else
                lstBoxActionsInterval.SelectedIndex = 2
        End Select

        Select Case settings.TachesSynchronizationRange
            Case SynchronizationRange.synch15Days
                lstBoxTachesIntervalle.SelectedIndex = 0
            Case SynchronizationRange.synch3Months
                lstBoxTachesIntervalle.SelectedIndex = 1
            ' The tasks list has only two items, so any range other than 15 days falls back to
            ' index 1 (3 months).
            Case Else
                lstBoxTachesIntervalle.SelectedIndex = 1
        End Select

        'Etat de la synchro
        lstBoxSynchAuto.Items.AddRange({cstStrDemarre, cstStrArrete})

        'Intervalle de mise à jour
        lstBoxInteralleMaj.Items.AddRange({cstStrUneMinute, cstStrCinqMinutes, cstStrDixMinutes})
        ' UpdateInterval is in seconds: 60 selects index 0 and 300 selects index 1. Any other
        ' value, 600 included, selects index 2, "10 minutes".
        Select Case settings.UpdateInterval
            Case 60
                lstBoxInteralleMaj.SelectedIndex = 0
            Case 300
                lstBoxInteralleMaj.SelectedIndex = 1
            Case Else
                lstBoxInteralleMaj.SelectedIndex = 2
        End Select

    End Sub

    'Clic on OK button
    Private Sub BtnOk_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Dim strUser As String = txtUser.Text
        Dim strPassword As String = txtPassword.Text
        Dim strServer As String = txtHost.Text
        Dim strPort As String = txtPort.Text
        Dim strMainLibrary As String = txtMainLibrary.Text

        ' These defaults stand when a list has no selection (index -1). The actions range then
        ' stays synchAll, the tasks range stays 3 months and the interval stays 60 seconds.
        Dim eSynchronizationRange As SynchronizationRange = SynchronizationRange.synchAll
        Dim eTachesSynchronizationRange As SynchronizationRange = SynchronizationRange.synch3Months

        Dim iInterval As Integer = 60
        Dim strtachesAppl As String = txtTachesAPPL.Text
        Dim strTachesNdos As String = txtTachesNDOS.Text
        Dim bActionsSynchroniser As Boolean = chkActionsSynchroniser.Checked
        Dim bTachesSynchroniser As Boolean = chkTachesSynchroniser.Checked
        Dim bOpenEmail As Boolean = chkEmailsOpenAfterSaveInEureka.Checked

        'Intervale de synchro
        Select Case lstBoxActionsInterval.SelectedIndex
            Case 0
                eSynchronizationRange = SynchronizationRange.synch15Days
            Case 1
                eSynchronizationRange = SynchronizationRange.synch3Months
        End Select

        Select Case lstBoxTachesIntervalle.SelectedIndex
            Case 0
                eTachesSynchronizationRange = SynchronizationRange.synch15Days
            Case 1
                eTachesSynchronizationRange = SynchronizationRange.synch3Months

        End Select

        'Intervale de mise à jour des données
        Select Case lstBoxInteralleMaj.SelectedItem
            Case cstStrUneMinute
                iInterval = 60
            Case cstStrCinqMinutes
                iInterval = 300
            Case cstStrDixMinutes
                iInterval = 600
        End Select

        Dim settings = SettingsManager.GetInstance
        ' Arguments are positional, so their order must match SetSettings exactly. Note that both
        ' ranges are passed tasks first, then actions.
        settings.SetSettings(strServer, strPort, strMainLibrary, strUser, strPassword,
                                    strtachesAppl, strTachesNdos, bActionsSynchroniser,
                                    bTachesSynchroniser, eTachesSynchronizationRange,
                                    eSynchronizationRange, iInterval, bOpenEmail)
        Close()

    End Sub

    'Clic On Cancel button
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

    'Clic on Test Connection button
    Private Sub BtnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        ' The test uses the text box values, not the saved settings. Only an absolute http or
        ' https URL goes on to Login; anything else shows the URL error.
        Dim strServerWsErp As String = WebServicesErp.GetServerName(txtHost.Text, txtPort.Text)

        Dim strServer As Uri = Nothing

        If Uri.TryCreate(strServerWsErp, UriKind.Absolute, strServer) AndAlso (strServer.Scheme = Uri.UriSchemeHttp Or strServer.Scheme = Uri.UriSchemeHttps) Then

            Dim bTestOK As Boolean = WebServicesErp.Login(strServerWsErp, txtUser.Text, txtPassword.Text)

            Dim bPlanningVisible As Boolean = ApplicationUtils.GetPlanningInterneVisible()
            'if "Planning interne (tâches)" feature is not available, always synch tasks
            Dim lSettingsManager As SettingsManager = SettingsManager.GetInstance
            ' The tasks sync box is ticked only when the planning feature was hidden in the
            ' settings but is now reported as available.
            If lSettingsManager.PlanningInterneVisible = False Then
                If bPlanningVisible = True Then
                    chkTachesSynchroniser.Checked = True
                End If
            End If

            'update parameter's view
            ApplicationUtils.RefreshFunctionalaties()

            ' This must run after RefreshFunctionalaties so the tabs reflect the updated
            ' visibility flags.
            UpdateTabPagesVisibility()

            If bTestOK = True Then
                MessageBox.Show(Messages.txtMsgConnectionSucceded, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Dim strErrMessage As String = Messages.txtErrConnection
                ' The log's last error message replaces the generic connection error when one
                ' exists.
                Dim lastMsgLog = LogManager.GetInstance.GetLastErrorMessage
                If lastMsgLog IsNot Nothing Then
                    strErrMessage = lastMsgLog
                End If
                MessageBox.Show(strErrMessage, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            MessageBox.Show(Messages.txtErrUrl, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

    End Sub

    Private Sub TabControl_Selecting(sender As Object, e As TabControlCancelEventArgs) Handles tabControl.Selecting
        If (CType(sender, TabControl).SelectedIndex = 1) Then

            ' Reads the last synchronization time and the live thread state each time the
            ' selection event reports index 1, so the tab shows current values.
            txtLastSynch.Text = LogManager.GetInstance.GetLastSynchronization

            'test the synchrontzation state
            Dim bRunning As Boolean = ThreadUtils.Instance.IsRunning()
            UpdateState(bRunning)

        End If
    End Sub

    Private Sub lstBoxSynchAuto_SelectedValueChanged(sender As Object, e As EventArgs) Handles lstBoxSynchAuto.SelectedValueChanged
        ' Any item other than "Démarré", including no selection, is treated as stopped and stops
        ' the thread.
        Dim bRunning As Boolean = (CType(lstBoxSynchAuto.SelectedItem, String) = cstStrDemarre)
        UpdateState(bRunning)
    End Sub

#End Region

#End Region
End Class
