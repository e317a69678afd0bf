' Builds the task pane's client summary: on load, three bordered panels of "label : value" lines
' for the contact, the last interaction and the next interaction are stacked in groupBoxInfos, and
' the tree view is hidden. The Visualize button sends the id of the mail open in the active
' inspector, with the server URL, to WebServicesErp.GetMail.
Imports System.Drawing

Public Class TaskPaneControl

  Private Function AlignStrings(value1 As String, value2 As String) As String
    Return value1 & " : " & value2
  End Function


  Private Function GetInformation(clientInformation As OlClientInformation) As TreeNode
    ' Tree form of the same entries, one child node per entry in the same "label : value" form.
    Dim infoTreenode As New TreeNode(clientInformation.Title)

    For Each entry In clientInformation.Entries
      infoTreenode.Nodes.Add(AlignStrings(entry.Item2, entry.Item3))
    Next

    Return infoTreenode
  End Function


  Private Function AddPanel(clientInformation As OlClientInformation) As Panel
    Dim pnlInBox As New Panel()
    pnlInBox.Height = 20
    pnlInBox.BorderStyle = BorderStyle.FixedSingle

    For Each entry In clientInformation.Entries
      Dim lblinInBox As New Label()
      lblinInBox.Text = entry.Item2 & " : " & entry.Item3
      ' Item1 is the row index: row 2 sits at y = 44. The panel height follows the last entry
      ' processed, 30 + 2 × 20 = 70, and stays 20 when there are no entries.
      lblinInBox.Location = New Point(4, 4 + (entry.Item1 * 20))
      lblinInBox.Width = 200
      pnlInBox.Controls.Add(lblinInBox)

      pnlInBox.Height = 30 + (entry.Item1 * 20)
    Next

    Return pnlInBox
  End Function

  Private Sub TaskPaneControl_Load(sender As Object, e As EventArgs) Handles Me.Load
    Dim clientInformations = New OlClientInformations
    Dim initialLocation As New Point()

    initialLocation.X = 4
    initialLocation.Y = 20

    Dim pnlInBox1 = AddPanel(clientInformations.GetContact)
    pnlInBox1.Location = initialLocation
    ' Each panel starts 4 px below the previous one: a 70 px panel at y = 20 puts the next at y =
    ' 94.
    initialLocation.Y = initialLocation.Y + 4 + pnlInBox1.Height

    Dim pnlInBox2 = AddPanel(clientInformations.GetLastInteraction)
    pnlInBox2.Location = initialLocation
    initialLocation.Y = initialLocation.Y + 4 + pnlInBox2.Height

    Dim pnlInBox3 = AddPanel(clientInformations.GetNextInteraction)
    pnlInBox3.Location = initialLocation

    groupBoxInfos.Controls.Add(pnlInBox1)
    groupBoxInfos.Controls.Add(pnlInBox2)
    groupBoxInfos.Controls.Add(pnlInBox3)

    treeViewInfos.Visible = False
  End Sub

  Private Sub BtnVisualize_Click(sender As Object, e As EventArgs) Handles btnVisualize.Click
    Dim server As String = ApplicationUtils.GetServeurUrl()

    Dim mailItem = ApplicationUtils.ConvertToMailItem(Globals.EurekaAddIn.Application.ActiveInspector.CurrentItem)
    Dim mail As OlEmail = New OlEmail(mailItem)
    Dim idMail = mail.GetMailId

    WebServicesErp.GetMail(server, idMail)
  End Sub

End Class
