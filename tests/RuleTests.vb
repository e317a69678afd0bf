Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class RuleTests

    <Fact>
    Public Sub ConversionUtils_ReadsTheErpDateAndTimeForms()
        ' A five-digit time carries no leading zero for the hour: "93000" reads as 9:30:00, the
        ' form the ERP sends for morning times.
        Assert.Equal(New DateTime(2026, 12, 15, 9, 30, 0), ConversionUtils.ConvertDateTime("20261215", "93000"))
        Assert.Equal(New DateTime(2026, 12, 15, 14, 5, 7), ConversionUtils.ConvertDateTime("20261215", "140507"))
        ' A one-digit time is read as a whole hour, so "7" gives 07:00:00 and not seven seconds.
        Assert.Equal(New DateTime(2026, 12, 15, 7, 0, 0), ConversionUtils.ConvertDateTime("20261215", "7"))
        ' A seven-character date does not parse, and the call returns DateTime.MinValue instead of
        ' throwing.
        Assert.Equal(DateTime.MinValue, ConversionUtils.ConvertDateTime("2026121", "7"))
        ' The "0" date, which GetDateFromDateTime produces for MinValue, maps back to MinValue, so
        ' the two conversions round-trip the empty date.
        Assert.Equal(DateTime.MinValue, ConversionUtils.SecureConvertDateTime("0", "0"))
        ' Under the Secure variant, an empty time gives MinValue even when the date is valid.
        Assert.Equal(DateTime.MinValue, ConversionUtils.SecureConvertDateTime("20261215", ""))
        Assert.Equal("0", ConversionUtils.GetDateFromDateTime(DateTime.MinValue))
        ' The output is always six digits in HHmmss, so 14:30 becomes "143000".
        Assert.Equal("143000", ConversionUtils.GetTimeFromDateTime(New DateTime(2026, 1, 2, 14, 30, 0)))
    End Sub

    <Fact>
    Public Sub OutlookUtils_FindsAppointmentsByActionNumberAndContactsByFullName_WithQuotes()
        TestHost.Run(Sub()
                         Dim item = TestHost.NewEurekaAppointment("Numéro avec apostrophe", Date.Today.AddDays(20), "1001", "VIS")
                         ' NumAction is set through the wrapper to write it onto the item, where
                         ' FindAppointment then looks for it.
                         Dim action As New OlAction(item) With {.NumAction = "O'1"}
                         ' The lookup ignores the trailing spaces of the ERP field, and the
                         ' apostrophe inside the filter value does not break the search.
                         Assert.Same(item, OutlookUtils.FindAppointment(New Action With {.NumAction = "O'1  "}, Nothing))
                         ' When nothing matches, the lookup returns Nothing and does not throw.
                         Assert.Null(OutlookUtils.FindAppointment(New Action With {.NumAction = "O'2"}, Nothing))

                         Dim contact As Outlook.ContactItem = TestHost.App.CreateItem(Outlook.OlItemType.olContactItem)
                         ' The doubled quotes in the literal put real double quotes into the full
                         ' name, which tests the escaping of the contact filter.
                         contact.FullName = "Le ""Bon"" Coin"
                         contact.Move(OutlookUtils.GetContactFolder(OlFolders.ContactFolder))
                         Assert.Same(contact, OutlookUtils.FindContact(New Client With {.RSSC = "Le ""Bon"" Coin"}, Nothing))
                         ' The full name must match exactly: the same name without its quotes
                         ' finds nothing.
                         Assert.Null(OutlookUtils.FindContact(New Client With {.RSSC = "Le Bon Coin"}, Nothing))
                     End Sub)
    End Sub

    <Fact>
    Public Sub OlTache_UpdateIsReadBackThroughItsFields_AndOnlyPlanningAppointmentsAreTasks()
        TestHost.Run(Sub()
                         Dim tache As New OlTache(Nothing)
                         ' The ERP gives start and end times without a leading zero; "83000" and
                         ' "113000" become 8:30 and 11:30 below.
                         tache.Update(New Tache With {.NumeroOrdre = "8001", .Matricule = "demo", .DateDebut = "20270104", .HeureDebut = "83000", .HeureFin = "113000",
                                                      .NumeroOperation = "20", .Operation = "Audit", .Affaire = "Affaire X", .Libelle = "Audit réseau", .Client = "Client X", .AFacturer = "O", .Commentaire = "RAS"})
                         Dim item = tache.GetAppointmentItem()
                         ' A second wrapper over the saved item proves that each value was stored
                         ' on the item, not only held by the first wrapper.
                         Dim read As New OlTache(item)
                         Assert.Equal({"8001", "demo", "20", "Audit", "Affaire X", "Audit réseau", "Client X", "O", "RAS"},
                                      {read.NumeroOrdre, read.Matricule, read.NumeroOperation, read.Operation, read.Affaire, read.Libelle, read.Client, read.AFacturer, read.Commentaire})
                         Assert.Equal(New DateTime(2027, 1, 4, 8, 30, 0), item.Start)
                         Assert.Equal(New DateTime(2027, 1, 4, 11, 30, 0), item.End)
                         Assert.Equal(OlCategory.AppointmentCategory, item.Categories)
                         Assert.True(OlTache.IsEurekaTache(item))
                         ' A plain new appointment and a mail item both fail the check, so the
                         ' test only passes when the category set by Update is there.
                         Assert.False(OlTache.IsEurekaTache(TestHost.App.CreateItem(Outlook.OlItemType.olAppointmentItem)))
                         Assert.False(OlTache.IsEurekaTache(TestHost.App.CreateItem(Outlook.OlItemType.olMailItem)))
                     End Sub)
    End Sub

End Class
