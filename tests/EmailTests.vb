Imports Newtonsoft.Json.Linq
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class EmailTests

    ''' <summary>
    ''' This returns the first email the ERP recorded whose object equals the subject, or Nothing if
    ''' there is none; the unreachable-server test relies on that Nothing.
    ''' </summary>
    Private Shared Function ErpMail(subject As String) As JToken
        Return TestHost.Erp()("emails").FirstOrDefault(Function(m) CStr(m("object")) = subject)
    End Function

    Private Shared Function FileNames(mail As JToken) As String()
        ' Names are sorted so the assertions do not depend on the order in which the files were
        ' sent.
        Return mail("files").Select(Function(f) CStr(f("filename"))).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Public Sub SaveSelectedEmails_StoresTheMailAndItsData_MarksItReadAndMovesIt()
        TestHost.Run(Sub()
                         Dim mail = TestHost.FindItem(Of Outlook.MailItem)("Boîte de réception", "Devis à enregistrer")
                         Dim explorer = TestHost.App.ActiveExplorer()
                         ' BtnSaveEmail works on the explorer's selection, so the inbox is made
                         ' current and the mail selected before the click.
                         explorer.CurrentFolder = TestHost.Folder("Boîte de réception")
                         explorer.SelectItems({mail})

                         TestHost.Host.Click("BtnSaveEmail")

                         Dim saved = ErpMail("Devis à enregistrer")
                         Assert.NotNull(saved)
                         Assert.Equal("contact@dupont.fr", CStr(saved("mailfrom")))
                         Assert.Equal("Paul Dupont", CStr(saved("sendername")))
                         Assert.Equal("devis.1@dupont.fr", CStr(saved("mailid")))
                         Assert.Equal("High", CStr(saved("importance")))
                         Assert.Equal("Merci de nous envoyer le devis.", CStr(saved("bodytext")))
                         ' A received mail is recorded with hasdata True and issentemail False,
                         ' and its importance is sent as the enum name text.
                         Assert.True(CBool(saved("hasdata")))
                         Assert.False(CBool(saved("issentemail")))
                         ' Recipients keep To before CC, each with its type name.
                         Assert.Equal({"jean.commercial@exemple.fr/To", "commercial@exemple.fr/CC"}, saved("recipients").Select(Function(r) CStr(r("address")) & "/" & CStr(r("type"))).ToArray())
                         ' The inline logo is not sent; the .msg copy is.
                         Assert.Equal({"devis.pdf", "mail.msg"}, FileNames(saved))
                         ' A file's data field is the Base64 of the attachment's bytes.
                         Assert.Equal(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("PDF-DEVIS")), CStr(saved("files").FirstOrDefault(Function(f) CStr(f("filename")) = "devis.pdf")("data")))

                         ' After a successful save, the mail is marked read and moved into a
                         ' subfolder of the inbox.
                         Assert.False(mail.UnRead)
                         Dim folder = DirectCast(mail.Parent, Outlook.MAPIFolder)
                         Assert.Equal("Sauvegardés dans Eurêka", folder.Name)
                         Assert.Equal("Boîte de réception", folder.Parent.Name)
                     End Sub)
    End Sub

    <Fact>
    Public Sub SaveCurrentEmail_SavesTheMailOpenInTheInspector()
        TestHost.Run(Sub()
                         Dim mail = TestHost.FindItem(Of Outlook.MailItem)("Boîte de réception", "Commande ouverte")
                         mail.Display()
                         Dim window = TestHost.Host.InspectorWindows.Last()
                         ' Another mail opened and closed meanwhile leaves this one the inspector in use.
                         TestHost.FindItem(Of Outlook.MailItem)("Boîte de réception", "Question tarif").Display()
                         TestHost.Host.InspectorWindows.Last().Close()
                         ' The save button must be visible in the inspector of a received mail
                         ' that stayed open.
                         Assert.True(TestHost.Host.IsVisible("BtnSaveCurrentEmail", window.Inspector))

                         ' The click is given the inspector explicitly, so it must save that
                         ' window's mail and not the one opened and closed in between.
                         TestHost.Host.Click("BtnSaveCurrentEmail", window.Inspector)
                         window.Close()

                         Dim saved = ErpMail("Commande ouverte")
                         Assert.Equal("cmd.2@martinsarl.fr", CStr(saved("mailid")))
                         Assert.Equal("Normal", CStr(saved("importance")))
                         ' Only the .msg copy is sent for this mail.
                         Assert.Equal({"mail.msg"}, FileNames(saved))
                         Assert.Equal("Sauvegardés dans Eurêka", DirectCast(mail.Parent, Outlook.MAPIFolder).Name)
                     End Sub)
    End Sub

    <Fact>
    Public Sub SendAndSave_SendsTheMailAndSavesItsCopyAsSent()
        TestHost.Run(Sub()
                         Dim mail As Outlook.MailItem = TestHost.App.CreateItem(Outlook.OlItemType.olMailItem)
                         mail.Subject = "Proposition commerciale"
                         mail.Body = "Voici notre proposition."
                         mail.Display()
                         Dim window = TestHost.Host.InspectorWindows.Last()
                         ' Both addresses are typed in a single To field separated by a semicolon;
                         ' the saved record must list them as two recipients in the same order.
                         window.Page.Controls("txtÀ").Text = "marie@martin-sarl.fr; paul@dupont.fr"
                         Assert.True(TestHost.Host.IsVisible("BtnSendAndSaveCurrentEmail", window.Inspector))

                         ' This sends the mail, so a copy must appear in Sent Items. The record is
                         ' flagged as sent, with the current account as sender.
                         TestHost.Host.Click("BtnSendAndSaveCurrentEmail", window.Inspector)
                         window.Close()

                         Assert.NotNull(TestHost.FindItem(Of Outlook.MailItem)("Éléments envoyés", "Proposition commerciale"))
                         Dim saved = ErpMail("Proposition commerciale")
                         Assert.True(CBool(saved("issentemail")))
                         Assert.Equal("jean.commercial@exemple.fr", CStr(saved("mailfrom")))
                         Assert.Equal("Jean Commercial", CStr(saved("sendername")))
                         Assert.Equal({"marie@martin-sarl.fr", "paul@dupont.fr"}, saved("recipients").Select(Function(r) CStr(r("address"))).ToArray())
                     End Sub)
    End Sub

    <Fact>
    Public Sub SaveEmail_WhenTheServerCannotBeReached_ShowsTheErrorAndLeavesTheMail()
        TestHost.Run(Sub()
                         Dim mail = TestHost.FindItem(Of Outlook.MailItem)("Boîte de réception", "Serveur absent")
                         Dim settings = SettingsManager.GetInstance()
                         ' Port 1 makes the connection fail. The Finally puts the real port back
                         ' even if SaveEmail throws, so later tests can still reach the ERP.
                         settings.Port = "1"
                         Try
                             ApplicationUtils.SaveEmail(mail, False, True)
                         Finally
                             settings.Port = TestHost.ErpPort
                         End Try

                         ' StartsWith allows extra detail to follow the error text in the message
                         ' shown.
                         Assert.StartsWith(Messages.txtErrEngistrerEmail, TestHost.Shown.Last())
                         ' A failed save must change nothing: the mail stays unread, stays in the
                         ' inbox and has no ERP record.
                         Assert.True(mail.UnRead)
                         Assert.Equal("Boîte de réception", DirectCast(mail.Parent, Outlook.MAPIFolder).Name)
                         Assert.Null(ErpMail("Serveur absent"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub MailId_WithoutMessageIdHeader_IsMadeFromTheReceivedTimeAndTheSenderDomain()
        TestHost.Run(Sub()
                         Dim mail = TestHost.FindItem(Of Outlook.MailItem)("Boîte de réception", "Sans en-tête")
                         Assert.Equal(Hex(mail.ReceivedTime.Ticks).ToLower() & "@exemple.org", New OlEmail(mail).GetMailId())
                     End Sub)
    End Sub

End Class
