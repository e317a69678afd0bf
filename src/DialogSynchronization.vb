' Runs the configured synchronizations on a BackgroundWorker while the form shows progress and
' results. Load wires DoWork, ProgressChanged and Synchro.OnProgress, then starts the worker; each
' OnProgress event becomes a ReportProgress call, which ProgressChanged handles on the form's
' thread. DoWork ends with a report of 100, the value on which ProgressChanged shows success or
' failure, lists the logged items and enables Close. FormClosing refuses to close before then, and
' afterwards unhooks the handlers.
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class DialogSynchronization

#Region "member variable space"
  ''' <summary>
  ''' Set each time a log row is selected: the matching appointment, or Nothing when none matches.
  ''' </summary>
  Private _SelectedAppointement As Outlook.AppointmentItem = Nothing
  Private _BackgroundWorker As System.ComponentModel.BackgroundWorker = Nothing
  ''' <summary>
  ''' Written by DoWork on the worker thread; ProgressChanged reads it only once the final report of
  ''' 100 arrives.
  ''' </summary>
  Private _Success As Boolean = False

#End Region

#Region "Properties"
  Public ReadOnly Property SelectedAppointement As Outlook.AppointmentItem
    Get
      Return _SelectedAppointement
    End Get
  End Property
#End Region

#Region "Private methods"
  Private Sub DialogSynchronization_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    ThreadUtils.Instance.Stop()

    ' Utilisation d'un thread pour l'activité en cours (synchronisation) car elle est longue et evite de bloquer Outlook.
    _BackgroundWorker = New System.ComponentModel.BackgroundWorker

    _BackgroundWorker.WorkerReportsProgress = True
    _BackgroundWorker.WorkerSupportsCancellation = True
    _Nb = 0
    AddHandler _BackgroundWorker.DoWork, AddressOf BackgroundWorker_DoWork
    AddHandler _BackgroundWorker.ProgressChanged, AddressOf BackgroundWorker_ProgressChanged

    AddHandler Synchro.OnProgress, AddressOf OnProgress

    ' Optional report an intial 0%
    _BackgroundWorker.ReportProgress(0)

    ' Start Async code that can run in background
    _BackgroundWorker.RunWorkerAsync()

    lstViewErrors.Items.Clear()
    lstViewErrors.CheckBoxes = False
    ProgressBar1.Value = 0
    lblProgressionDetails.ForeColor = Color.Black
    lblProgressionDetails.Text = "Début de la Synchronisation"
    btnCancel.Enabled = True
    btnClose.Enabled = False
  End Sub

  Private _Nb As Integer = 0
  Private Sub OnProgress(Method As String, Percentage As Integer, CurrentElementIndex As Integer, NbElements As Integer)
    _Nb = _Nb + 1
    ' The percentage counts progress events and ignores their arguments: the 4th event gives 5 and
    ' the 20th gives 25, and CInt rounds half to even, so the 2nd gives 2. From the 80th event on
    ' it stays at 99, leaving 100 to mark the end of DoWork.
    Dim iPercentage = CInt(_Nb * 5 / 4)
    If iPercentage > 99 Then iPercentage = 99

    Dim synchronizationState = New SynchronizationState(Method, CurrentElementIndex, NbElements)

    _BackgroundWorker.ReportProgress(iPercentage, synchronizationState)
  End Sub

  Private Sub BackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
    ProgressBar1.Value = e.ProgressPercentage
    ProgressBar1.BackColor = Color.LightBlue

    If e.ProgressPercentage < 100 Then
      lblProgressionDetails.Text = GetSynchronizationStateMessage(e.UserState)
    End If

    If (e.ProgressPercentage = 100) Then
      If _Success Then
        lblProgressionDetails.ForeColor = Color.Green
        lblProgressionDetails.Text = Messages.txtMsgSynchSucceded

        ' Rows are added in the order of Logs, so a row's index is its log's index, which the
        ' selection handler relies on.
        For Each log As LogItemAction In LogItemsManager.GetInstance.Logs
          Dim item As New ListViewItem(Messages.txtMsgLogErrorPart1 & log.Date & Messages.txtMsgLogErrorPart2)
          item.SubItems.Add(New ListViewItem.ListViewSubItem(item, log.Objet))
          lstViewErrors.Items.Add(item)
        Next

        lstViewErrors.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
      Else
        lblProgressionDetails.ForeColor = Color.Red
        lblProgressionDetails.Text = Messages.txtMsgSynchFailed
      End If

      btnCancel.Enabled = False
      btnClose.Enabled = True
    End If
  End Sub

  Private Function GetSynchronizationStateMessage(pObject As Object) As String
    Dim strState As String = String.Empty

    ' Reports without a SynchronizationState, such as the initial 0 and the final 100, give an
    ' empty string.
    If TypeOf pObject Is SynchronizationState Then
      Dim synchronizationState = CType(pObject, SynchronizationState)
      ' The current element index and the element count are format arguments 0 and 1, e.g. 3 and
      ' 12 for the third of twelve elements.
      strState = String.Format(SynchronizationMessages.GetMessage(synchronizationState.SynchronizationStep), synchronizationState.CurrentElementIndex, synchronizationState.ElementsCount)

      lblProgressionDetails.Text = strState
    End If

    Return strState
  End Function

  Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
    ' _Success holds True only when every sync that ran here succeeded and none threw; a cancel
    ' skips the calendar sync and ends the run as a failure.
    Try
      If SettingsManager.GetInstance().ActionsSynchronize Then
        _Success = Synchro.DoSynchroActions()
      End If

      If SettingsManager.GetInstance().TachesSynchronize AndAlso SettingsManager.GetInstance().PlanningInterneVisible AndAlso Not _BackgroundWorker.CancellationPending Then
        ' With action sync on, both syncs must succeed; with it off, the calendar result alone
        ' decides.
        _Success = Synchro.DoSynchroCalendrier() AndAlso (_Success OrElse Not SettingsManager.GetInstance().ActionsSynchronize)
      End If
      _Success = _Success AndAlso Not _BackgroundWorker.CancellationPending
    Catch ex As Exception
      _Success = False
      LogManager.GetInstance().Log(LogDataType.Error, False, Date.Now, ex.Message, ex.StackTrace)
    End Try

    ' Only this final report reaches 100; the event count is then reset for a later run.
    _BackgroundWorker.ReportProgress(100)
    _Nb = 0
    _BackgroundWorker.CancelAsync()
  End Sub

  Private Sub lstViewErrors_ItemSelectionChanged(sender As Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles lstViewErrors.ItemSelectionChanged
    Dim selectedIndices = lstViewErrors.SelectedIndices

    If selectedIndices.Count > 0 Then
      Dim index = selectedIndices.Item(0)
      Dim selLog = LogItemsManager.GetInstance.Logs(index)

      ' Matches on subject and on the start time's default string form, so the appointment is only
      ' found when that string equals the log's Date; Display(False) opens it without blocking.
      _SelectedAppointement = OutlookUtils.GetAppointementItems.Where(Function(x) (x.Subject = selLog.Objet) AndAlso (x.Start.ToString = selLog.Date)).FirstOrDefault
      If _SelectedAppointement IsNot Nothing Then
        _SelectedAppointement.Display(False)
      End If
    End If
  End Sub

  Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
    Close()
  End Sub

  Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
    ' Only sets CancellationPending, which DoWork reads between and after the syncs, so a sync
    ' under way runs to its end.
    _BackgroundWorker.CancelAsync()
  End Sub

  Private Sub DialogSynchronization_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
    ' Closing is refused while btnClose is disabled, and the sync's handlers then stay.
    e.Cancel = Not btnClose.Enabled
    If e.Cancel Then Return
    RemoveHandler _BackgroundWorker.DoWork, AddressOf BackgroundWorker_DoWork
    RemoveHandler _BackgroundWorker.ProgressChanged, AddressOf BackgroundWorker_ProgressChanged

    ' Stops later Synchro progress events from reaching this closed form.
    RemoveHandler Synchro.OnProgress, AddressOf OnProgress
  End Sub
#End Region
End Class
