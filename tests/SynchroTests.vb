Imports Newtonsoft.Json.Linq
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class SynchroTests

    ''' <summary>
    ''' ErpList parses the ERP's data file again on each call, so every lookup sees what was last
    ''' written; name selects a top-level array such as "actions", "textes", "fichiers" or
    ''' "clients".
    ''' </summary>
    Private Shared Function ErpList(name As String) As IEnumerable(Of JToken)
        Return TestHost.Erp()(name).Children()
    End Function

    ''' <summary>
    ''' Texte returns the texd of the first text record with that action number and type, or Nothing
    ''' when there is none; "TXC" carries the report text and "COF" the Outlook note.
    ''' </summary>
    Private Shared Function Texte(nacc As String, type As String) As String
        Dim t = ErpList("textes").FirstOrDefault(Function(x) CStr(x("nacc")) = nacc AndAlso CStr(x("type")) = type)
        Return If(t Is Nothing, Nothing, CStr(t("texd")))
    End Function

    ''' <summary>
    ''' AppointmentOfAction filters the add-in calendar by the Eureka.NACC user property and returns
    ''' the first match, or Nothing, which the tests use to show that an action was not pulled.
    ''' </summary>
    Private Shared Function AppointmentOfAction(nacc As String) As Outlook.AppointmentItem
        Return TestHost.Folder("Calendrier/Eurêka").Items.Restrict("[Eureka.NACC] = '" & nacc & "'").Cast(Of Outlook.AppointmentItem)().FirstOrDefault()
    End Function

    <Fact>
    Public Sub ActionsToErp_SendsACompleteAppointmentWithItsReportNoteAndAttachment_AndLogsAnIncompleteOne()
        TestHost.Run(Sub()
                         ' The start is ten o'clock three days ahead, and it must come back from
                         ' the ERP as date yyyyMMdd and time "100000".
                         Dim complete = TestHost.NewEurekaAppointment("Visite de démonstration", Date.Today.AddDays(3).AddHours(10), "1001", "VIS")
                         complete.Body = "Note Outlook"
                         OutlookUtils.SetUserProperty(complete, "Eureka.CompteRenduTexte", "Rapport Outlook")
                         ' The attachment bytes are expected on the ERP side base64-encoded, under
                         ' the same file name and the new action's number.
                         complete.Attachments.Add(New Outlook.Attachment With {.FileName = "plan.pdf", .Data = Text.Encoding.UTF8.GetBytes("PLAN")})
                         complete.Save()
                         ' An empty client number makes this appointment incomplete: the pass must
                         ' log it by subject and skip it, not fail.
                         TestHost.NewEurekaAppointment("Rendez-vous incomplet", Date.Today.AddDays(4).AddHours(9), "", "VIS")

                         ' The pass still returns True although one appointment in the batch was
                         ' rejected.
                         Assert.True(Synchro.DoSynchroActions())

                         ' The action number is written back onto the item as Eureka.NACC once the
                         ' ERP has created the action, and every check below keys on it.
                         Dim nacc = CStr(TestHost.Prop(complete, "Eureka.NACC"))
                         Assert.False(String.IsNullOrEmpty(nacc))
                         Dim action = ErpList("actions").Single(Function(a) CStr(a("nacc")) = nacc)
                         Assert.Equal("Visite de démonstration", CStr(action("obrl")))
                         Assert.Equal("1001", CStr(action("ncli")))
                         Assert.Equal("VIS", CStr(action("pact")))
                         ' The representative code is filled in by the synchronisation, since the
                         ' item never sets it.
                         Assert.Equal("R01", CStr(action("crep")))
                         Assert.Equal(Date.Today.AddDays(3).ToString("yyyyMMdd"), CStr(action("dacd")))
                         Assert.Equal("100000", CStr(action("hhdb")))
                         ' The body becomes the action's text field, while the CompteRenduTexte
                         ' property goes up separately as a TXC text record.
                         Assert.Equal("Note Outlook", CStr(action("text")))
                         Assert.Equal("Rapport Outlook", Texte(nacc, "TXC"))
                         Dim file = ErpList("fichiers").Single(Function(f) CStr(f("nacc")) = nacc)
                         Assert.Equal("plan.pdf", CStr(file("filename")))
                         Assert.Equal(Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("PLAN")), CStr(file("data")))
                         ' The incomplete appointment appears in LogItemsManager under its subject
                         ' and never reaches the ERP's actions.
                         Assert.Contains(LogItemsManager.GetInstance().Logs, Function(l) l.Objet = "Rendez-vous incomplet")
                         Assert.DoesNotContain(ErpList("actions"), Function(a) CStr(a("obrl")) = "Rendez-vous incomplet")

                         ' Changed in Outlook and not yet synchronised (as its Informations region marks it when
                         ' saved), it is updated: the note goes up as COF, the attachment already sent is not sent again.
                         complete.Body = "Note modifiée"
                         ' The wrapper is built only for its effect on the item; the Save that
                         ' follows keeps the not-synchronised flag for the next pass.
                         Dim edited As New OlAction(complete) With {.EstSynchronisee = False}
                         complete.Save()
                         Assert.True(Synchro.DoSynchroActions())
                         ' On update, the changed note is stored both as a COF text and in the
                         ' action's text field.
                         Assert.Equal("Note modifiée", Texte(nacc, "COF"))
                         Assert.Equal("Note modifiée", CStr(ErpList("actions").Single(Function(a) CStr(a("nacc")) = nacc)("text")))
                         ' Only one file record exists for the action, so the attachment sent on
                         ' the first pass was not uploaded again.
                         Assert.Single(ErpList("fichiers").Where(Function(f) CStr(f("nacc")) = nacc))
                     End Sub)
    End Sub

    <Fact>
    Public Sub ActionsFromErp_BecomeAppointmentsWithTheirReportAndNote_AndLaterChangesUpdateThem()
        TestHost.Run(Sub()
                         ' No appointments are set up in Outlook here, so this pass only pulls the
                         ' ERP's actions into the calendar.
                         Assert.True(Synchro.DoSynchroActions())

                         Dim item = AppointmentOfAction("1")
                         Assert.NotNull(item)
                         Assert.Equal("Relance commande", item.Subject)
                         Assert.Equal(Date.Today.AddDays(2).AddHours(14), item.Start)
                         ' The pulled action starts at 14:00 two days ahead and lasts half an
                         ' hour.
                         Assert.Equal(Date.Today.AddDays(2).AddHours(14.5), item.End)
                         Assert.Equal("1002", TestHost.Prop(item, "Eureka.NumClient"))
                         Assert.Equal("TEL", TestHost.Prop(item, "Eureka.CodeAction"))
                         Assert.Equal("Commande à relancer.", TestHost.Prop(item, "Eureka.CompteRenduTexte"))
                         Assert.Equal("Note ERP : rappeler.", item.Body)
                         ' The synchronised flag is kept as the string "True", not as a Boolean.
                         Assert.Equal("True", TestHost.Prop(item, "Eureka.RdvSynchronise"))
                         Assert.False(item.ReminderSet)
                         ' Another representative's action stays out.
                         Assert.Null(AppointmentOfAction("2"))

                         Dim server = ApplicationUtils.GetServeurUrl()
                         ' The action is fetched and changed through the same web service the
                         ' add-in uses, so the change reaches the ERP with its own timestamp.
                         Dim changed = WebServicesErp.GetActions(server, Nothing, Nothing).Actions.Single(Function(a) a.NumAction = "1")
                         changed.ObjetRelance = "Relance commande urgente"
                         ' The ERP stamps the change to the second: it is made a second after the synchronisation.
                         Threading.Thread.Sleep(1000)
                         ' UpdateAction returns Nothing on failure, which would leave the next
                         ' pass with nothing to pull.
                         Assert.NotNull(WebServicesErp.UpdateAction(server, changed))
                         Assert.True(Synchro.DoSynchroActions())
                         ' The second pass sees the newer ERP stamp and carries the new subject
                         ' into the existing appointment.
                         Assert.Equal("Relance commande urgente", AppointmentOfAction("1").Subject)
                     End Sub)
    End Sub

    <Fact>
    Public Sub Customers_SyncBothWays_AndActionCodesAreCached()
        TestHost.Run(Sub()
                         Assert.True(Synchro.DoSynchroActions())

                         ' The list is read again after each pass, because contacts created or
                         ' changed by the pass appear only in a new read.
                         Dim contacts = TestHost.Folder("Contacts/Eurêka").Items.Cast(Of Outlook.ContactItem)().ToList()
                         Dim martin = contacts.Single(Function(c) c.FullName = "Martin SARL")
                         Assert.Equal("1002", TestHost.Prop(martin, "Eureka.NumClient"))
                         Assert.Equal("marie@martin-sarl.fr", martin.Email1Address)
                         Assert.Equal("Paris", martin.BusinessAddressCity)
                         ' The outstanding amount is stored on the contact as text with two
                         ' decimals.
                         Assert.Equal("1300.00", TestHost.Prop(contacts.Single(Function(c) c.FullName = "Dupont SA"), "Eureka.Encours"))
                         ' A client belonging to another representative is not pulled into
                         ' Outlook.
                         Assert.DoesNotContain(contacts, Function(c) c.FullName = "Autre Représentant SA")

                         ' A contact that exists only in Outlook is created in the ERP with the
                         ' representative code and a newly assigned client number.
                         Dim added = ErpList("clients").Single(Function(c) CStr(c("rssc")) = "Nouveau Client SARL")
                         Assert.Equal("R01", CStr(added("crep")))
                         Assert.Equal("contact@nouveau.fr", CStr(added("emai")))
                         Assert.False(String.IsNullOrEmpty(CStr(added("ncli"))))

                         ' The action codes are cached during the pass, and the comparison also
                         ' checks their order.
                         Assert.Equal({"VIS", "TEL", "RDV"}, CachedDataManager.GetInstance().ActionsCodes.Select(Function(c) c.Code).ToArray())

                         ' A client changed in the ERP after the synchronisation, with the same amount, updates its
                         ' contact; the ERP stamps the change to the second, so it is made a second later. The client
                         ' created in the ERP is read back too.
                         Dim server = ApplicationUtils.GetServeurUrl()
                         Dim changed = WebServicesErp.GetClients(server).Clients.Single(Function(c) c.NumClient = "1002")
                         changed.Ville = "Marseille"
                         Threading.Thread.Sleep(1000)
                         Assert.NotNull(WebServicesErp.UpdateClient(server, changed))
                         Assert.True(Synchro.DoSynchroActions())
                         contacts = TestHost.Folder("Contacts/Eurêka").Items.Cast(Of Outlook.ContactItem)().ToList()
                         Assert.Equal("Marseille", contacts.Single(Function(c) c.FullName = "Martin SARL").BusinessAddressCity)
                         ' The client created in the ERP on the first pass comes back as a
                         ' contact, with a zero outstanding written as "0.00".
                         Assert.Equal("0.00", TestHost.Prop(contacts.Single(Function(c) c.FullName = "Nouveau Client SARL"), "Eureka.Encours"))
                     End Sub)
    End Sub

    <Fact>
    Public Sub Planning_TheUsersTasksInTheRangeBecomePlanningAppointments_ShownByTheTaskRegion()
        TestHost.Run(Sub()
                         Dim progress As New List(Of String)
                         ' Each progress report is recorded as phase:percentage:index/count, which
                         ' the assertion below compares as a whole.
                         Dim onProgress As Synchro.OnProgressEventHandler = Sub(phase, percentage, index, count) progress.Add(phase & ":" & percentage & ":" & index & "/" & count)
                         AddHandler Synchro.OnProgress, onProgress
                         Assert.True(Synchro.DoSynchroCalendrier())
                         ' OnProgress is a shared event, so the handler is removed at once to keep
                         ' it out of later passes and tests.
                         RemoveHandler Synchro.OnProgress, onProgress
                         ' One task in range: the task phase (0) reports it as 100 %.
                         Assert.Equal({"0:100:1/1"}, progress.ToArray())

                         ' Planning appointments go to their own folder, apart from the calendar
                         ' that holds synchronised actions.
                         Dim items = TestHost.Folder("Calendrier/Eurêka.Planning").Items.Cast(Of Outlook.AppointmentItem)().ToList()
                         Assert.Equal({"5001"}, items.Select(Function(i) New OlTache(i).NumeroOrdre).ToArray())
                         Dim item = items.Single()
                         ' Planning items carry their own message class, in addition to the
                         ' category checked by IsEurekaTache.
                         Assert.Equal("IPM.Appointment.Eureka", item.MessageClass)
                         Assert.Equal(Date.Today.AddDays(1).AddHours(8), item.Start)
                         Assert.Equal(Date.Today.AddDays(1).AddHours(12), item.End)
                         Assert.Equal("Câblage du bâtiment B", item.Subject)

                         ' Display opens an inspector, and the task region is looked up in the
                         ' last inspector window opened.
                         item.Display()
                         Dim window = TestHost.Host.InspectorWindows.Last()
                         Dim form = window.Regions.OfType(Of TacheForm)().Single()
                         Assert.Null(window.Page.Parent)
                         Assert.Equal("demo", form.txtMatricule.Text)
                         Assert.Equal("10", form.txtNumeroOperation.Text)
                         Assert.Equal("Installation", form.txtOperation.Text)
                         Assert.Equal("Réseau Dupont", form.txtAffaire.Text)
                         Assert.Equal("Câblage du bâtiment B", form.txtTache.Text)
                         Assert.Equal("Dupont SA", form.txtClient.Text)
                         Assert.Equal("O", form.txtAFacturer.Text)
                         Assert.Equal("Prévoir la nacelle.", form.txtSujet.Text)
                         ' The window is closed so that no inspector stays open for the tests that
                         ' follow.
                         window.Close()
                     End Sub)
    End Sub

    <Fact>
    Public Sub BackgroundWorker_SynchronisesWhileRunning_AndStopsAfterTenFailuresInARow()
        TestHost.Run(Sub()
                         Dim settings = SettingsManager.GetInstance()
                         ' The private BackgroundWorker is read by reflection only so the test can
                         ' wait until it is idle.
                         Dim worker = DirectCast(GetType(ThreadUtils).GetField("_BackgroundWorker", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(ThreadUtils.Instance), ComponentModel.BackgroundWorker)
                         ' A successful Synch log entry is the only signal that a background pass
                         ' has finished.
                         Dim synchs = Function() LogManager.GetInstance().Logs.Count(Function(l) l.Type = LogDataType.Synch AndAlso l.Success)
                         ' The first pass throws: it is logged and the worker goes on to the next one.
                         Dim thrown As Boolean = False
                         Dim throwOnce As Synchro.OnProgressEventHandler = Sub(phase, percentage, index, count)
                                                                               ' The handler throws on the first progress report
                                                                               ' only, so exactly one pass fails and later passes
                                                                               ' run normally.
                                                                               If Not thrown Then thrown = True : Throw New InvalidOperationException("Panne du passage")
                                                                           End Sub
                         ' An interval of zero makes passes follow each other without waiting.
                         settings.UpdateInterval = 0
                         Try
                             Dim before = synchs()
                             AddHandler Synchro.OnProgress, throwOnce
                             ThreadUtils.Instance.Run()
                             ' WaitUntil pumps the UI thread; a new successful pass after the
                             ' failed one shows that the worker carried on.
                             TestHost.WaitUntil(Function() synchs() > before)
                             Assert.True(thrown)
                             Assert.Equal("Panne du passage", LogManager.GetInstance().GetLastErrorMessage())
                             ThreadUtils.Instance.Stop()
                             ' The worker must be idle before the port changes, so the next Run
                             ' starts a fresh loop.
                             TestHost.WaitUntil(Function() Not worker.IsBusy)

                             ' Port "1" makes every connection to the ERP fail.
                             settings.Port = "1"
                             ThreadUtils.Instance.Run()
                             Assert.True(ThreadUtils.Instance.IsRunning())
                             TestHost.WaitUntil(Function() Not ThreadUtils.Instance.IsRunning())
                             TestHost.WaitUntil(Function() Not worker.IsBusy)
                             ' The private retry counter is read by reflection, and the worker
                             ' must have stopped after exactly ten failures in a row.
                             Dim failures = CInt(GetType(ThreadUtils).GetField("_CounterNbRetry", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(ThreadUtils.Instance))
                             Assert.Equal(10, failures)
                         Finally
                             RemoveHandler Synchro.OnProgress, throwOnce
                             ThreadUtils.Instance.Stop()
                             settings.Port = TestHost.ErpPort
                             settings.UpdateInterval = 60
                             ' The cleanup restores the handler, port and interval and logs in
                             ' again, so later tests start with a working connection.
                             Synchro.LoginIfNotLogged(True)
                         End Try
                     End Sub)
    End Sub

End Class
