Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class RibbonTests

    <Fact>
    Public Sub EditAndNewTaskButtons_OpenThePlanningAppointments_EditShownOnlyForAPlanningAppointment()
        TestHost.Run(Sub()
                         ' The test logs in first and requires the login to succeed before the
                         ' planning appointment is built.
                         Assert.True(Synchro.LoginIfNotLogged(True))
                         Dim tache As New OlTache(Nothing)
                         ' Dates go in as yyyyMMdd and times as HHmmss strings. Here that is
                         ' tomorrow from 14:00 to 15:00, which MoveToEurekaFolder then files in
                         ' the planning folder.
                         tache.Update(New Tache With {.NumeroOrdre = "7001", .Matricule = "demo", .DateDebut = Date.Today.AddDays(1).ToString("yyyyMMdd"), .HeureDebut = "140000", .HeureFin = "150000", .Libelle = "Tâche à modifier"})
                         tache.MoveToEurekaFolder()
                         Dim item = tache.GetAppointmentItem()
                         Dim explorer = TestHost.App.ActiveExplorer()
                         explorer.CurrentFolder = TestHost.Folder("Calendrier/Eurêka.Planning")
                         explorer.SelectItems({item})
                         ' Edit is shown when the selected item is a planning appointment.
                         Assert.True(TestHost.Host.IsVisible("BtnEditTask"))

                         TestHost.Host.Click("BtnEditTask")
                         Dim window = TestHost.Host.InspectorWindows.Last()
                         ' The inspector must show the same selected item, with its TacheForm
                         ' region attached.
                         Assert.Same(item, window.Inspector.CurrentItem)
                         Assert.NotEmpty(window.Regions.OfType(Of TacheForm)())
                         window.Close()

                         ' Selecting an Eurêka appointment that is not in the planning hides the
                         ' Edit button.
                         explorer.SelectItems({TestHost.NewEurekaAppointment("Pas une tâche", Date.Today.AddDays(9), "1001", "VIS")})
                         Assert.False(TestHost.Host.IsVisible("BtnEditTask"))

                         TestHost.Host.Click("BtnNewTask")
                         window = TestHost.Host.InspectorWindows.Last()
                         Dim created = DirectCast(window.Inspector.CurrentItem, Outlook.AppointmentItem)
                         ' A new task is created directly in the planning calendar folder.
                         Assert.Same(TestHost.Folder("Calendrier/Eurêka.Planning"), created.Parent)
                         window.Close()
                     End Sub)
    End Sub

    <Fact>
    Public Sub TaskPane_ShowsTheSendersClientWithItsLastAndNextInteraction_AndGoesWithTheInspector()
        TestHost.Run(Sub()
                         ' One past and one future appointment for client 1001 around the current
                         ' time are expected to appear as the last and next interaction in the
                         ' pane.
                         TestHost.NewEurekaAppointment("Visite passée", DateTime.Now.AddHours(-1), "1001", "VIS")
                         TestHost.NewEurekaAppointment("Visite prévue", DateTime.Now.AddHours(1), "1001", "VIS")
                         Dim mail = TestHost.FindItem(Of Outlook.MailItem)("Boîte de réception", "Question tarif")
                         Dim addIn = Globals.EurekaAddIn
                         ' The wrapper count is recorded before Display, so the checks below are
                         ' relative to whatever wrappers earlier tests left open.
                         Dim wrappers = addIn.InspectorWrappers.Count

                         mail.Display()
                         Dim window = TestHost.Host.InspectorWindows.Last()
                         ' DoEvents processes pending messages so that work queued by Display runs
                         ' before the pane is looked up.
                         Application.DoEvents()
                         ' The pane belonging to this mail is the one whose Window is this
                         ' inspector.
                         Dim pane = addIn.CustomTaskPanes.Cast(Of Microsoft.Office.Tools.CustomTaskPane)().Single(Function(p) p.Window Is window.Inspector)
                         Dim panels = DirectCast(pane.Control, TaskPaneControl).groupBoxInfos.Controls.OfType(Of Panel)().ToList()
                         Dim texts = Function(i As Integer) panels(i).Controls.Cast(Of Control)().Select(Function(c) c.Text).ToList()
                         ' There are three panels: the first holds the sender's client, the second
                         ' the last interaction and the third the next one.
                         Assert.Equal(3, panels.Count)
                         Assert.Contains("Nom : Dupont SA", texts(0))
                         Assert.Contains("Téléphone : 04 72 00 00 01", texts(0))
                         Assert.Contains("Objet : Visite passée", texts(1))
                         Assert.Contains("Objet : Visite prévue", texts(2))
                         Assert.Equal(wrappers + 1, addIn.InspectorWrappers.Count)

                         ' Closing the inspector must remove both its wrapper and its task pane.
                         window.Close()
                         Assert.Equal(wrappers, addIn.InspectorWrappers.Count)
                         Assert.DoesNotContain(pane, addIn.CustomTaskPanes.Cast(Of Microsoft.Office.Tools.CustomTaskPane)())
                     End Sub)
    End Sub

    <Fact>
    Public Sub Ribbon_FeatureButtonsFollowTheLoggedUser_AndAFolderSwitchRefreshesIt()
        TestHost.Run(Sub()
                         Try
                             ' The crm user gets only the email save and the parameters; the sync,
                             ' appointment and task buttons stay hidden.
                             TestHost.UseSettings("crm", "crm")
                             Assert.True(Synchro.LoginIfNotLogged(True))
                             Assert.True(TestHost.Host.IsVisible("BtnSaveEmail"))
                             Assert.False(TestHost.Host.IsVisible("BtnSynchronizationMail"))
                             Assert.False(TestHost.Host.IsVisible("BtnNewAppointement"))
                             Assert.False(TestHost.Host.IsVisible("BtnNewTask"))
                             Assert.True(TestHost.Host.IsVisible("BtnParameter"))

                             TestHost.UseSettings("demo", "demo")
                             Assert.True(Synchro.LoginIfNotLogged(True))
                             Assert.True(TestHost.Host.IsVisible("BtnSynchronizationMail"))
                             Assert.True(TestHost.Host.IsVisible("BtnNewAppointement"))
                             Assert.True(TestHost.Host.IsVisible("BtnNewTask"))

                             ' This counts ribbon invalidations during the folder switch; exactly
                             ' one is expected.
                             Dim refreshed As Integer = 0
                             Dim handler As EventHandler = Sub() refreshed += 1
                             AddHandler TestHost.Host.RibbonUI.Invalidated, handler
                             TestHost.App.ActiveExplorer().CurrentFolder = TestHost.Folder("Calendrier")
                             RemoveHandler TestHost.Host.RibbonUI.Invalidated, handler
                             Assert.Equal(1, refreshed)
                         Finally
                             TestHost.UseSettings("demo", "demo")
                             Synchro.LoginIfNotLogged(True)
                         End Try
                     End Sub)
    End Sub

    <Fact>
    Public Sub Ribbon_ALoginOnTheBackgroundWorkerShowsTheFeatureButtons_RefreshedOnTheUIThread()
        TestHost.Run(Sub()
                         ' A separate explorer window is shown so that the button's Visible
                         ' property and VisibleChanged event can be watched directly.
                         Dim explorer As New OutlookHost.ExplorerWindow(TestHost.Host)
                         explorer.Show()
                         Try
                             TestHost.UseSettings("crm", "crm")
                             Assert.True(Synchro.LoginIfNotLogged(True))
                             Dim button = explorer.Controls.Find("BtnSynchronizationMail", True).Single()
                             Assert.False(button.Visible)

                             TestHost.UseSettings("demo", "demo")
                             Dim refreshedOn As Threading.Thread = Nothing
                             AddHandler button.VisibleChanged, Sub() refreshedOn = Threading.Thread.CurrentThread
                             ' The login runs on a pool thread while the test thread polls. The
                             ' VisibleChanged handler records the thread it runs on, which must be
                             ' the test's own thread.
                             Dim login = Threading.Tasks.Task.Run(Function() Synchro.LoginIfNotLogged(True))
                             TestHost.WaitUntil(Function() login.IsCompleted AndAlso button.Visible)
                             Assert.True(login.Result)
                             Assert.Same(Threading.Thread.CurrentThread, refreshedOn)
                         Finally
                             ' The extra explorer is closed and the demo credentials are restored,
                             ' whether or not the assertions passed.
                             explorer.Close()
                             TestHost.UseSettings("demo", "demo")
                         End Try
                     End Sub)
    End Sub

End Class
