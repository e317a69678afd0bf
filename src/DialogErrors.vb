' Shows logged problem items, newest first, and lets the user open the matching Outlook
' appointment. On load, each LogItemAction from the shared LogItemsManager instance becomes a row:
' a sentence built around its date, plus its Objet column. The log object is kept in the row's
' Tag. Selecting a row uses that log to find an appointment by subject and start text, stores it
' in SelectedAppointement and shows it. Erase empties the shared log and the list together.
Imports System.Linq
Imports Microsoft.Office.Interop.Outlook

Public Class DialogErrors

    Private _SelectedAppointement As AppointmentItem = Nothing
    Public ReadOnly Property SelectedAppointement() As AppointmentItem
        Get
            Return _SelectedAppointement
        End Get
    End Property

    Private Sub Errors_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Me.lstViewErrors.Items.Clear()
        Me.lstViewErrors.CheckBoxes = False

        Dim logItemsAction As LogItemAction() = LogItemsManager.GetInstance.Logs
        If logItemsAction IsNot Nothing Then
            ' Parsing each Date string sorts the rows chronologically rather than as text. A log
            ' whose date cannot be parsed makes Date.Parse throw while the form loads.
            logItemsAction = logItemsAction.OrderByDescending(Function(log) Date.Parse(log.Date)).ToArray()

            For Each log In logItemsAction
                Dim item = New ListViewItem(Messages.txtMsgLogErrorPart1 & log.Date & Messages.txtMsgLogErrorPart2)
                item.SubItems.Add(New ListViewItem.ListViewSubItem(item, log.Objet))
                ' The selection handler reads the log back from Tag with DirectCast, so Tag must
                ' hold a LogItemAction.
                item.Tag = log
                Me.lstViewErrors.Items.Add(item)
            Next
        End If

        Me.lstViewErrors.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

    End Sub

    Private Sub lstViewErrors_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lstViewErrors.ItemSelectionChanged

        Dim listSelectedIndex As ListView.SelectedIndexCollection = lstViewErrors.SelectedIndices
        ' Deselection also raises this event, so the count check skips the moment when nothing is
        ' selected. Only the first selected index is used.
        If listSelectedIndex.Count > 0 Then
            Dim selectedIndex = listSelectedIndex.Item(0)
            Dim log = DirectCast(lstViewErrors.Items(selectedIndex).Tag, LogItemAction)
            ' The match depends on Start.ToString producing exactly the stored Date text under the
            ' current culture. When nothing matches, FirstOrDefault returns Nothing and clears any
            ' earlier selection.
            Dim item As AppointmentItem = OutlookUtils.GetAppointementItems.Where(Function(x) x.Subject = log.Objet AndAlso x.Start.ToString = log.Date).FirstOrDefault()
            _SelectedAppointement = item
            If _SelectedAppointement IsNot Nothing Then
                ' Display(False) opens the appointment without blocking, so this dialog stays
                ' usable.
                _SelectedAppointement.Display(False)
            End If
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnErase_Click(sender As Object, e As EventArgs) Handles btnErase.Click
        LogItemsManager.GetInstance.ResetLog()
        Me.lstViewErrors.Items.Clear()
    End Sub

End Class
