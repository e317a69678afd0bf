' Runs synchronization in the background through a single shared worker. Run sets the running flag
' and posts a start of the BackgroundWorker to the add-in's synchronization context. The worker
' then loops: it calls Synchro.DoSynchroActions when Outlook is connected and synchronization is
' enabled, and then sleeps for the configured interval. Stop and the retry limit end the loop only
' by clearing _IsRunning, which the loop reads once per pass.
Imports System.ComponentModel
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class ThreadUtils
    ''' <summary>
    ''' Created lazily under _Lock, so two threads reading Instance at the same time can't build two
    ''' instances.
    ''' </summary>
    Private Shared _Instance As ThreadUtils
    Private _BackgroundWorker As BackgroundWorker = Nothing
    Private _IsRunning As Boolean = False
    Private Shared ReadOnly _Lock As New Object()
    Private _NbRetryMax As Integer = 10
    ''' <summary>
    ''' Counts failed passes since the last Run or Stop. A successful pass doesn't reset it, so ten
    ''' failures in total end the loop.
    ''' </summary>
    Private _CounterNbRetry As Integer = 0

    Public Shared ReadOnly Property Instance() As ThreadUtils
        Get
            SyncLock _Lock
                If _Instance Is Nothing Then
                    _Instance = New ThreadUtils()
                End If
                Return _Instance
            End SyncLock
        End Get
    End Property

    Private Sub New()
        _BackgroundWorker = New BackgroundWorker()
        AddHandler _BackgroundWorker.DoWork, AddressOf BackgroundWorker_DoWork
        _BackgroundWorker.WorkerSupportsCancellation = True
    End Sub

    Public Function IsRunning() As Boolean
        Return _IsRunning
    End Function

    Public Sub WakeUp()
        ' Sleep(0) only yields the rest of the caller's time slice. It doesn't shorten the
        ' worker's sleep.
        System.Threading.Thread.Sleep(0)
    End Sub

    Public Sub Run()
        If Not _IsRunning Then
            _IsRunning = True
            _CounterNbRetry = 0
            ' If an earlier loop is still sleeping after Stop, no new start is posted. That
            ' earlier loop carries on, because it sees _IsRunning True again.
            If Not _BackgroundWorker.IsBusy Then
                ' RunWorkerAsync is posted to the add-in's synchronization context, so the worker
                ' is started from that context's thread, unless a start posted before it has
                ' already started the worker.
                Globals.EurekaAddIn.SynchronizationContext.Post(Sub()
                                                                    If Not _BackgroundWorker.IsBusy Then _BackgroundWorker.RunWorkerAsync()
                                                                End Sub, Nothing)
            End If
        End If
    End Sub

    Public Sub [Stop]()
        If _IsRunning Then
            _IsRunning = False
            _CounterNbRetry = 0
            ' CancelAsync only sets CancellationPending, which the loop doesn't read. The loop
            ' exits after its current sleep, once it sees _IsRunning False.
            _BackgroundWorker.CancelAsync()
        End If
    End Sub

    Private Sub BackgroundWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        While _IsRunning
            System.Threading.Thread.CurrentThread.Priority = System.Threading.ThreadPriority.Lowest
            ' The connection mode is compared as a number, so olNoExchange (0) and olOffline (100)
            ' skip the pass while the cached and online modes run it. And evaluates both sides, so
            ' the setting is read even when the mode test fails.
            If Globals.EurekaAddIn.Application.GetNamespace("MAPI").ExchangeConnectionMode > Outlook.OlExchangeConnectionMode.olOffline And SettingsManager.GetInstance().ActionsSynchronize Then
                Dim bSynchronized As Boolean = False
                ' A pass that throws is logged and counts as a failed pass.
                Try
                    bSynchronized = Synchro.DoSynchroActions()
                Catch ex As Exception
                    LogManager.GetInstance().Log(LogDataType.Error, False, Date.Now, ex.Message, ex.StackTrace)
                End Try
                If Not bSynchronized Then
                    _CounterNbRetry = _CounterNbRetry + 1
                    If _CounterNbRetry = _NbRetryMax Then
                        _IsRunning = False
                    End If
                End If
            End If
            ' UpdateInterval is multiplied by 1000, so a value of 60 sleeps 60000 ms. The sleep
            ' also runs after skipped passes, so a reconnection is noticed only after a full
            ' interval.
            System.Threading.Thread.Sleep(SettingsManager.GetInstance().UpdateInterval * 1000)
        End While
    End Sub

End Class
