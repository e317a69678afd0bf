Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' One block of the task pane: a title and its rows (row index, label, value).
''' </summary>
Public Class OlClientInformation
    Public Property Title As String
    Public Property Entries As New List(Of Tuple(Of Integer, String, String))
End Class

''' <summary>
''' What the add-in knows of the client who sent the mail open in the active inspector: the Eurêka
''' contact whose e-mail is the sender's, and that client's Eurêka appointments. Without a match
''' each block has its title and no rows.
''' </summary>
Public Class OlClientInformations
    Private _Contact As Outlook.ContactItem = Nothing
    ''' <summary>
    ''' The Eurêka appointments of the contact's client, read once for both interactions.
    ''' </summary>
    Private _Appointments As Outlook.AppointmentItem() = {}

    Public Sub New()
        Dim mail As Outlook.MailItem = ApplicationUtils.ConvertToMailItem(Globals.EurekaAddIn.Application.ActiveInspector.CurrentItem)
        Dim sender As String = New OlEmail(mail).GetSenderEmailAddress()
        If Not String.IsNullOrEmpty(sender) Then
            _Contact = OutlookUtils.GetContactItems().FirstOrDefault(Function(c) String.Equals(c.Email1Address, sender, StringComparison.OrdinalIgnoreCase))
        End If
        If _Contact IsNot Nothing Then
            Dim numClient As String = New OlClient(_Contact).NumClient
            _Appointments = OutlookUtils.GetAppointementItems().Where(Function(a) New OlAction(a).NumClient = numClient).ToArray()
        End If
    End Sub

    Public Function GetContact() As OlClientInformation
        Dim info As New OlClientInformation With {.Title = "Contact"}
        If _Contact IsNot Nothing Then
            Dim client As New OlClient(_Contact)
            info.Entries.Add(Tuple.Create(0, "Nom", client.RSSC))
            info.Entries.Add(Tuple.Create(1, "Téléphone", client.Telephone))
            info.Entries.Add(Tuple.Create(2, "Encours", client.Encours))
        End If
        Return info
    End Function

    Public Function GetLastInteraction() As OlClientInformation
        Dim last As Outlook.AppointmentItem = _Appointments.Where(Function(a) a.Start < DateTime.Now).OrderByDescending(Function(a) a.Start).FirstOrDefault()
        Return ToInformation("Dernière interaction", last)
    End Function

    Public Function GetNextInteraction() As OlClientInformation
        Dim [next] As Outlook.AppointmentItem = _Appointments.Where(Function(a) a.Start >= DateTime.Now).OrderBy(Function(a) a.Start).FirstOrDefault()
        Return ToInformation("Prochaine interaction", [next])
    End Function

    Private Shared Function ToInformation(title As String, appointment As Outlook.AppointmentItem) As OlClientInformation
        Dim info As New OlClientInformation With {.Title = title}
        If appointment IsNot Nothing Then
            info.Entries.Add(Tuple.Create(0, "Date", appointment.Start.ToString("g")))
            info.Entries.Add(Tuple.Create(1, "Objet", appointment.Subject))
        End If
        Return info
    End Function

End Class
