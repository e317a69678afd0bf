Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class AppointmentTests

    ''' <summary>A new Eurêka appointment through the ribbon, with the action codes cached.</summary>
    Private Shared Function NewAppointment(subject As String) As OutlookHost.InspectorWindow
        ' Seeds the cache with two action codes before the ribbon click, so the Informations
        ' region builds its list from this fixed pair. The second pair, TEL, is the one a later
        ' test selects by index 1 and expects to find stored.
        CachedDataManager.GetInstance().ActionsCodes = {New ActionCode With {.Code = "VIS", .Libelle = "Visite"}, New ActionCode With {.Code = "TEL", .Libelle = "Appel téléphonique"}}
        ' The click opens a new inspector, which is taken as the last entry of InspectorWindows.
        ' No other inspector may open between the click and the next line, or the wrong window
        ' would be returned.
        TestHost.Host.Click("BtnNewAppointement", TestHost.App.ActiveExplorer())
        Dim window = TestHost.Host.InspectorWindows.Last()
        ' The subject is set after the window is open; the report region test later expects to
        ' read this text back in its object box.
        DirectCast(window.Inspector.CurrentItem, Outlook.AppointmentItem).Subject = subject
        Return window
    End Function

    <Fact>
    Public Sub NewAppointment_OpensAnEurekaAppointmentWithItsThreeRegions()
        ' The item made by the ribbon must carry the Eurêka category and pass
        ' OlAction.IsEurekaAction.
        TestHost.Run(Sub()
                         Dim window = NewAppointment("Nouveau rendez-vous")
                         Dim item = DirectCast(window.Inspector.CurrentItem, Outlook.AppointmentItem)
                         Assert.Equal(OlCategory.AppointmentCategory, item.Categories)
                         Assert.True(OlAction.IsEurekaAction(item))
                         ' The comparison uses arrays, so the three regions must appear in exactly
                         ' this order, not just be present.
                         Assert.Equal({"Informations", "Contact Eureka", "Compte rendu"}, window.Regions.Select(Function(r) r.Factory.Manifest.FormRegionName).ToArray())
                         ' Each test closes its windows so that later calls to
                         ' InspectorWindows.Last() pick up only newly opened inspectors.
                         window.Close()
                     End Sub)
    End Sub

    <Fact>
    Public Sub InformationsRegion_StoresTheChosenCode_AndSavingMovesTheAppointmentUnsynchronised()
        TestHost.Run(Sub()
                         Dim window = NewAppointment("Appel de suivi")
                         Dim item = DirectCast(window.Inspector.CurrentItem, Outlook.AppointmentItem)
                         Dim form = window.Regions.OfType(Of ActionForm)().Single()
                         ' The list shows the labels, not the codes, in the same order as the
                         ' cached action codes.
                         Assert.Equal({"Visite", "Appel téléphonique"}, form.lstboxType.Items.Cast(Of String)().ToArray())

                         ' Index 1 is the second cached label, so its code TEL is what the save
                         ' must write into Eureka.CodeAction.
                         form.lstboxType.SelectedIndex = 1
                         ' The save stores the code, sets the synchronised flag to the string
                         ' False and moves the item to the Eurêka calendar subfolder. Assert.Same
                         ' on Parent needs the host to return the very same folder object.
                         window.SaveButton.PerformClick()

                         Assert.Equal("TEL", TestHost.Prop(item, "Eureka.CodeAction"))
                         Assert.Equal("False", TestHost.Prop(item, "Eureka.RdvSynchronise"))
                         Assert.Same(TestHost.Folder("Calendrier/Eurêka"), item.Parent)
                         window.Close()

                         ' Opened again, the region shows the stored code.
                         item.Display()
                         ' Display opens a fresh inspector. The region there must map the stored
                         ' TEL back to its label.
                         window = TestHost.Host.InspectorWindows.Last()
                         Assert.Equal("Appel téléphonique", window.Regions.OfType(Of ActionForm)().Single().lstboxType.SelectedItem)
                         window.Close()
                     End Sub)
    End Sub

    <Fact>
    Public Sub ContactRegion_SearchFiltersTheList_AndCheckingAContactStoresIt()
        TestHost.Run(Sub()
                         Dim window = NewAppointment("Visite client")
                         Dim item = DirectCast(window.Inspector.CurrentItem, Outlook.AppointmentItem)
                         Dim form = window.Regions.OfType(Of ContactErpForm)().Single()
                         ' A newer appointment is open too; the user goes back to the first one.
                         Dim other = NewAppointment("Autre visite")
                         TestHost.Click(window)
                         Dim list = DirectCast(form.Controls.Find("lstView", True).Single(), ListView)
                         Dim search = DirectCast(form.Controls.Find("txtRechercher", True).Single(), TextBox)
                         ' At least two contacts must be listed before any search, so the single
                         ' row found later shows that the list was actually filtered.
                         Assert.True(list.Items.Count >= 2)

                         ' Text that matches no contact empties the list. The following lowercase
                         ' search still finds the capitalised client name, so matching ignores
                         ' case.
                         search.Text = "LYON 3"
                         Assert.Equal(0, list.Items.Count)
                         search.Text = "dupont"
                         Assert.Equal({"Dupont SA"}, list.Items.Cast(Of ListViewItem)().Select(Function(i) i.Text).ToArray())

                         ' Checking the row stores both the client number and the name at once,
                         ' without a save.
                         list.Items(0).Checked = True
                         Assert.Equal("1001", TestHost.Prop(item, "Eureka.NumClient"))
                         Assert.Equal("Dupont SA", TestHost.Prop(item, "Eureka.NomClient"))
                         Assert.Equal("", TestHost.Prop(DirectCast(other.Inspector.CurrentItem, Outlook.AppointmentItem), "Eureka.NumClient"))
                         other.Close()

                         ' Unchecking the row clears the stored number back to an empty string.
                         list.Items(0).Checked = False
                         Assert.Equal("", TestHost.Prop(item, "Eureka.NumClient"))
                         window.Close()
                     End Sub)
    End Sub

    <Fact>
    Public Sub ReportRegion_StoresTheTypedReportWhenTheAppointmentIsSaved()
        TestHost.Run(Sub()
                         Dim window = NewAppointment("Réunion de chantier")
                         Dim item = DirectCast(window.Inspector.CurrentItem, Outlook.AppointmentItem)
                         Dim form = window.Regions.OfType(Of ReportForm)().Single()
                         Dim report = DirectCast(form.Controls.Find("txtRichBox", True).Single(), RichTextBox)
                         ' Refresh runs before the object box is read; the box is expected to hold
                         ' the subject that was set after the window opened.
                         form.Refresh()
                         Assert.Equal("Réunion de chantier", DirectCast(form.Controls.Find("txtObject", True).Single(), TextBox).Text)

                         report.Text = "Chantier en avance."
                         ' Unlike a contact check, typed report text is not stored until the
                         ' appointment is saved.
                         Assert.Equal("", TestHost.Prop(item, "Eureka.CompteRenduTexte"))
                         window.SaveButton.PerformClick()

                         Assert.Equal("Chantier en avance.", TestHost.Prop(item, "Eureka.CompteRenduTexte"))
                         window.Close()
                     End Sub)
    End Sub

End Class
