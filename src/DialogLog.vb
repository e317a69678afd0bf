' Shows the detailed log from the shared LogManager instance, newest first, with one row per entry
' holding its date, message and stack trace. Erase clears the stored log and the visible rows
' together.
Imports System.Windows.Forms

Public Class DialogLog

    Private Sub DialogLog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.lstView.Items.Clear()
        Me.lstView.CheckBoxes = False

        Dim logDetailed As LogDataDetail() = LogManager.GetInstance.Logs
        If logDetailed IsNot Nothing Then
            ' Date.Parse orders the rows by real date rather than string order, and an unparsable
            ' date throws during load.
            logDetailed = logDetailed.OrderByDescending(Function(log) Date.Parse(log.Date)).ToArray()
            For Each log In logDetailed
                Dim item = New ListViewItem(log.Date)
                item.SubItems.Add(New ListViewItem.ListViewSubItem(item, log.Message))
                item.SubItems.Add(New ListViewItem.ListViewSubItem(item, log.StackTrace))
                Me.lstView.Items.Add(item)
            Next
            ' Columns are only resized when a log array was returned.
            Me.lstView.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        End If

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnErase_Click(sender As Object, e As EventArgs) Handles btnErase.Click
        ' The shared log is reset before the rows are cleared, so the view matches the emptied
        ' store.
        LogManager.GetInstance().ResetLog()
        Me.lstView.Items.Clear()
    End Sub
End Class
