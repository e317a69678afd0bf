' Synchronises sales actions, customers and calendar tasks between the ERP web services reached
' through WebServicesErp and the add-in's Outlook items. DoSynchroActions logs in and takes a date
' range from the server clock. It then pushes Outlook appointments with their reports, notes and
' attachments to the server, pulls server actions back into Outlook, does the same for customers,
' and refreshes the cached action codes. DoSynchroCalendrier separately pulls tasks for a window
' around today. Every read or write of an Outlook object goes through SendMessageMT, which runs a
' lambda synchronously on the add-in's SynchronizationContext and returns results through captured
' locals, while the last synchronisation time read from LogManager decides whether an existing
' Outlook item is overwritten.
Imports System.Threading
Imports Outlook = Microsoft.Office.Interop.Outlook

Public Class Synchro


    ''' <summary>
    ''' MAPI property name that CallOlActionGetAttachement passes to PropertyAccessor.GetProperty to
    ''' read an attachment's content as a byte array.
    ''' </summary>
    Const PR_ATTACH_DATA_BIN As String = "http://schemas.microsoft.com/mapi/proptag/0x37010102"

    ''' <summary>
    ''' Raised by ReportProgress with Percentage a multiple of 5 between 5 and 100. Handlers run on
    ''' the thread executing the loop, because the event is not passed through SendMessageMT. The
    ''' event is Shared, so handlers stay attached across runs.
    ''' </summary>
    Public Shared Event OnProgress(ByVal Method As String, ByVal Percentage As Integer, ByVal CurrentElementIndex As Integer, ByVal NbElements As Integer)

    ''' <summary>
    ''' Splits the work into 20 steps of 5% and raises OnProgress only when the current element
    ''' enters a new step, so a loop over 1000 items raises it 20 times instead of 1000. The
    ''' division is floating point and CInt rounds halves to even.
    ''' </summary>
    Private Shared Function ReportProgress(ByVal pName As String, ByVal pCurrentElementIndex As Integer, ByVal pNbElements As Integer) As Integer

        Dim wPrevPercentage As Integer = CInt(((pCurrentElementIndex - 1) * 20) / pNbElements)
        Dim wPercentage As Integer = CInt((pCurrentElementIndex * 20) / pNbElements)
        ' With 3 elements, element 1 gives steps 0 and CInt(6.67)=7, so 35% is reported; element 2
        ' gives 7 and 13, so 65%; element 3 gives 13 and 20, so 100%. With 40 elements, element 1
        ' gives 0 for both, because CInt(0.5)=0, and raises nothing.
        If (wPercentage > wPrevPercentage) Then

            RaiseEvent OnProgress(pName, wPercentage * 5, pCurrentElementIndex, pNbElements)

        End If

        ' Callers in this class ignore the returned step.
        Return wPercentage

    End Function

    ''' <summary>
    ''' Logs in with the stored server URL, user and password when no session is open or when force
    ''' is set; otherwise it returns True without contacting the server. Every attempt, successful
    ''' or not, refreshes the application's functionalities and is written to the LogManager log
    ''' with its result.
    ''' </summary>
    Public Shared Function LoginIfNotLogged(Optional ByVal force As Boolean = False) As Boolean

        Dim wResult As Boolean = True

        If (Not WebServicesErp.IsLogged OrElse force) Then

            Dim wSettingManager As SettingsManager = SettingsManager.GetInstance()

            Dim wServeurUrl As String = ApplicationUtils.GetServeurUrl()
            Dim wUser As String = wSettingManager.User
            Dim wPassword As String = wSettingManager.Password
            wResult = WebServicesErp.Login(wServeurUrl, wUser, wPassword)

            ApplicationUtils.RefreshFunctionalaties()

            LogManager.GetInstance().Log(LogDataType.Login, wResult, DateTime.Now, "", "")
        End If

        Return wResult
    End Function

    ''' <summary>
    ''' SynchronizationContext.Send blocks the calling thread until the callback has finished on the
    ''' add-in's context, so a value assigned inside the lambda can be read as soon as this returns.
    ''' </summary>
    Private Shared Sub SendMessageMT(ByVal callback As SendOrPostCallback)
        Globals.EurekaAddIn.SynchronizationContext.Send(callback, Nothing)
    End Sub

    ''' <summary>
    ''' Brings one ERP action into Outlook on the add-in's context. An action with no matching
    ''' appointment is written, and a matched one is rewritten only when its ERP modification time
    ''' is later than the last synchronisation. The action's report and text come from the lists
    ''' fetched once by SynchroActionsFromERP.
    ''' </summary>
    Private Shared Sub CallOlActionUpdate(pAction As Action,
                                          ByVal appointementItems As Microsoft.Office.Interop.Outlook.AppointmentItem(),
                                          ByVal comptesRendus As ResponseGetTextes,
                                          ByVal actionTextes As ResponseGetTextes)

        SendMessageMT(
            Sub()

                Dim wOutlookAppointmentItem As Outlook.AppointmentItem = OutlookUtils.FindAppointment(pAction, appointementItems)

                Dim wIsUpdate As Boolean = IsNothing(wOutlookAppointmentItem)

                ' Si l'action n'existe pas dans Outlook alors on met à jour
                If (Not IsNothing(wOutlookAppointmentItem)) Then

                    Dim wDateModificationERP As DateTime = ConversionUtils.SecureConvertDateTime(pAction.DateModification, pAction.HeureModification)
                    ' A conversion result equal to the default DateTime counts as no modification
                    ' date, and a matched appointment is then left unchanged.
                    If wDateModificationERP <> Nothing Then

                        Dim wDateDernierSynchronisation As New DateTime
                        ' When the stored value does not parse, TryParse leaves DateTime.MinValue,
                        ' so any real modification date counts as newer and the appointment is
                        ' rewritten.
                        DateTime.TryParse(LogManager.GetInstance().GetLastSynchronization(), wDateDernierSynchronisation)
                        If wDateModificationERP.CompareTo(wDateDernierSynchronisation) > 0 Then
                            wIsUpdate = True
                        End If

                    End If

                End If

                If wIsUpdate Then

                    ' C'est une action à synchroniser dans Outlook 

                    If (pAction.DateDebut.Length < 8) Then
                        ' C'est une action statique
                    Else
                        ' Only actions whose DateDebut has at least eight characters reach this
                        ' block; shorter ones are not written to Outlook.
                        Try

                            Dim wOlAction As New OlAction(wOutlookAppointmentItem)
                            OlAction.MakeEurekaAction(wOlAction.GetAppointmentItem())
                            wOlAction.MoveToEurekaFolder()

                            ' Mise à jour du compte rendu

                            Dim wCompteRendu As Texte = comptesRendus.Textes.SingleOrDefault(Function(a As Texte) a.NumeroAction = pAction.NumAction)

                            ' SingleOrDefault returns Nothing when the action has no report and
                            ' throws when two texts share its number; that exception lands in the
                            ' Catch below and the action is skipped for this run and logged.
                            wOlAction.UpdateCompteRendu(wCompteRendu)


                            ' When a COF text exists for the action, it replaces pAction.Text so
                            ' that Update writes it; without one, the action keeps the Text it
                            ' came with. Duplicate numbers throw into the Catch, as for the
                            ' report.
                            Dim wActionTexte As Texte = actionTextes.Textes.SingleOrDefault(Function(a As Texte) a.NumeroAction = pAction.NumAction)
                            If (wActionTexte IsNot Nothing) Then
                                pAction.Text = wActionTexte.Texte
                            End If

                            ' Update du compte-rendu
                            wOlAction.UpdateCompteRendu(wCompteRendu)

                            ' The flag is set before Update so that the rewritten item carries it.
                            ' SynchroActionsToERP does not push an appointment whose converted
                            ' action has EstSynchronisee set, so this write is not sent back to
                            ' the server.
                            wOlAction.EstSynchronisee = True
                            wOlAction.Update(pAction)

                        Catch ex As Exception
                            ' The skipped action is listed with the synchronisation's errors.
                            LogItemsManager.GetInstance().Log(pAction.ObjetRelance, ConversionUtils.SecureConvertDateTime(pAction.DateDebut, pAction.HeureDebut).ToString(), pAction.CodeAction, pAction.NumClient, String.Empty)
                        End Try
                    End If
                End If

            End Sub)

    End Sub

    ''' <summary>
    ''' Creates an Outlook appointment for an ERP task only when none in the list matches it. A task
    ''' that already has an appointment is not touched, so later server changes to it do not reach
    ''' Outlook. An exception on one task is caught, and that task is left out.
    ''' </summary>
    Private Shared Sub CallOlTacheUpdate(pTache As Tache, appointementItems As Microsoft.Office.Interop.Outlook.AppointmentItem())

        SendMessageMT(
            Sub()

                Dim wOutlookAppointmentItem As Outlook.AppointmentItem = OutlookUtils.FindAppointment(pTache, appointementItems)

                If wOutlookAppointmentItem Is Nothing Then

                    Try

                        Dim wOlTache As New OlTache(wOutlookAppointmentItem)
                        wOlTache.Update(pTache)
                        wOlTache.MoveToEurekaFolder()

                    Catch ex As Exception

                    End Try

                End If

            End Sub)

    End Sub

    ''' <summary>
    ''' Brings one ERP customer into Outlook. A customer without a contact is written, and a matched
    ''' contact is rewritten when its Encours differs or when the ERP modification time is later
    ''' than the last synchronisation.
    ''' </summary>
    Private Shared Sub CallOlClientUpdate(pClient As Client, outlookContactItems As Microsoft.Office.Interop.Outlook.ContactItem())

        SendMessageMT(
            Sub()

                Dim wOutlookContactItem As Outlook.ContactItem = OutlookUtils.FindContact(pClient, outlookContactItems)
                Dim wOlClient As New OlClient(wOutlookContactItem)

                Dim wIsUpdate As Boolean = wOutlookContactItem Is Nothing

                If wOutlookContactItem IsNot Nothing Then

                    ' Test si la modification concerne l'encours
                    Dim wEncoursOutlook As String = wOlClient.Encours
                    If (Not wEncoursOutlook Is Nothing) Then
                        wEncoursOutlook = wEncoursOutlook.TrimEnd
                    End If
                    Dim wEncoursSage100 As String = pClient.Encours
                    If (Not wEncoursSage100 Is Nothing) Then
                        wEncoursSage100 = wEncoursSage100.TrimEnd
                    End If

                    ' After TrimEnd, trailing spaces are ignored, so "1200.00  " and "1200.00"
                    ' count as equal. VB string comparison treats Nothing as an empty string, so
                    ' Nothing against "" is equal too and triggers no update.
                    wIsUpdate = wEncoursOutlook <> wEncoursSage100

                    If (Not wIsUpdate) Then

                        Dim wDateModification As DateTime = ConversionUtils.SecureConvertDateTime(pClient.DateModification, pClient.HeureModification)
                        If wDateModification <> Nothing Then

                            Dim wDateSave As New DateTime
                            ' As in CallOlActionUpdate, an unparsable last synchronisation leaves
                            ' DateTime.MinValue, and any real modification date then forces the
                            ' update.
                            DateTime.TryParse(LogManager.GetInstance().GetLastSynchronization(), wDateSave)
                            If wDateModification.CompareTo(wDateSave) > 0 Then
                                wIsUpdate = True
                            End If

                        End If

                    End If
                End If

                If wIsUpdate Then
                    wOlClient.Update(pClient)
                End If

            End Sub)

    End Sub

    ''' <summary>
    ''' SynchroActionsToERP calls this right after AddAction succeeds, saving the server's number on
    ''' the appointment at once. The update branch of later runs requires a non-empty NumAction on
    ''' the converted appointment.
    ''' </summary>
    Private Shared Sub CallOlActionSetNumAction(ByVal outlookAppointment As Microsoft.Office.Interop.Outlook.AppointmentItem, ByVal nacc As String)

        SendMessageMT(
            Sub()

                Dim wOlAction As New OlAction(outlookAppointment)
                wOlAction.NumAction = nacc
                wOlAction.Save()

            End Sub)

    End Sub

    ''' <summary>
    ''' As in the other Call* functions, the result is captured in a local assigned inside the
    ''' lambda. Because Send waits for the lambda to finish, the local already holds the converted
    ''' customer when it is returned.
    ''' </summary>
    Private Shared Function CallOlClientToClient(ByVal outlookContact As Microsoft.Office.Interop.Outlook.ContactItem) As Client

        Dim wClient As Client = Nothing

        SendMessageMT(
            Sub()

                wClient = OlClient.ToClient(outlookContact)

            End Sub)

        Return wClient

    End Function


    ''' <summary>
    ''' Returns Nothing when the appointment's report text is Nothing, empty or only whitespace, so
    ''' blank reports are not sent to the server. Otherwise it returns the Texte built by
    ''' OlCompteRendu.ToCompteRendu for action number nacc.
    ''' </summary>
    Private Shared Function CallOlCompteRenduToCompteRendu(ByVal outlookAppointment As Microsoft.Office.Interop.Outlook.AppointmentItem, ByVal nacc As String) As Texte

        Dim wTexte As Texte = Nothing

        SendMessageMT(
            Sub()

                Dim wOlCompteRendu As New OlCompteRendu(outlookAppointment)

                Dim wCompteRendu As String = wOlCompteRendu.Texte
                If wCompteRendu IsNot Nothing Then
                    wCompteRendu = wOlCompteRendu.Texte.Trim()
                End If

                If Not String.IsNullOrEmpty(wCompteRendu) Then
                    wTexte = OlCompteRendu.ToCompteRendu(outlookAppointment, nacc)
                End If

            End Sub)

        Return wTexte

    End Function

    Private Shared Function CallOlActionToAction(ByVal outlookAppointment As Microsoft.Office.Interop.Outlook.AppointmentItem) As Action

        Dim wAction As Action = Nothing

        SendMessageMT(
            Sub()

                wAction = OlAction.ToAction(outlookAppointment)
            End Sub)

        Return wAction

    End Function

    ''' <summary>
    ''' Matches one appointment against the actions fetched from the server; Nothing means
    ''' SynchroActionsToERP treats the appointment as new and adds it.
    ''' </summary>
    Private Shared Function CallOlActionFind(ByVal outlookAppointment As Microsoft.Office.Interop.Outlook.AppointmentItem, ByVal actions As Action()) As Action

        Dim wAction As Action = Nothing

        SendMessageMT(
            Sub()

                wAction = OlAction.Find(outlookAppointment, actions)
            End Sub)

        Return wAction

    End Function

    ''' <summary>
    ''' Reads all Outlook contacts on the add-in's context; the caller then iterates the array on
    ''' its own thread.
    ''' </summary>
    Private Shared Function CallGetContactItems() As Microsoft.Office.Interop.Outlook.ContactItem()

        Dim wResult As Microsoft.Office.Interop.Outlook.ContactItem() = Nothing

        SendMessageMT(
            Sub()

                wResult = OutlookUtils.GetContactItems()
            End Sub)

        Return wResult

    End Function

    ''' <summary>
    ''' Returns the add-in's appointments whose Start lies in the range, with both ends included.
    ''' </summary>
    Private Shared Function CallGetAppointementItems(ByVal pDateDebut As DateTime, ByVal pDateFin As DateTime) As Microsoft.Office.Interop.Outlook.AppointmentItem()

        Dim wItems As Microsoft.Office.Interop.Outlook.AppointmentItem() = Nothing

        SendMessageMT(
            Sub()

                wItems = OutlookUtils.GetAppointementItems()

                ' When either date is the default DateTime, every appointment is returned
                ' unfiltered. Otherwise Fin is a midnight: for a range from day D to D+15 at
                ' 00:00, an appointment starting at 09:00 on D+15 falls outside.
                If (pDateDebut <> Nothing AndAlso pDateFin <> Nothing) Then
                    wItems = wItems.Where(
                                Function(x As Microsoft.Office.Interop.Outlook.AppointmentItem)
                                    Return (x.Start.CompareTo(pDateDebut) >= 0 AndAlso x.Start.CompareTo(pDateFin) <= 0)
                                End Function).ToArray()
                End If

            End Sub)

        Return wItems

    End Function

    ''' <summary>
    ''' Applies the same filtering as CallGetAppointementItems to the task appointments.
    ''' ClearTachesAppointementItems is called first, inside the same callback, before they are
    ''' read.
    ''' </summary>
    Private Shared Function CallGetTachesAppointementItems(ByVal pDateDebut As DateTime, ByVal pDateFin As DateTime) As Microsoft.Office.Interop.Outlook.AppointmentItem()

        Dim wItems As Microsoft.Office.Interop.Outlook.AppointmentItem() = Nothing

        SendMessageMT(
            Sub()

                OutlookUtils.ClearTachesAppointementItems()
                wItems = OutlookUtils.GetTachesAppointementItems()

                If (pDateDebut <> Nothing AndAlso pDateFin <> Nothing) Then
                    wItems = wItems.Where(
                                Function(x As Microsoft.Office.Interop.Outlook.AppointmentItem)
                                    Return (x.Start.CompareTo(pDateDebut) >= 0 AndAlso x.Start.CompareTo(pDateFin) <= 0)
                                End Function).ToArray()
                End If

            End Sub)

        Return wItems

    End Function

    Private Shared Function CallOlClientFind(ByVal outlookContact As Microsoft.Office.Interop.Outlook.ContactItem, ByVal clients As Client()) As Client

        Dim wClient As Client = Nothing

        SendMessageMT(
            Sub()

                wClient = OlClient.Find(outlookContact, clients)

            End Sub)

        Return wClient

    End Function

    ''' <summary>
    ''' pAttachment is typed Object, so PropertyAccessor.GetProperty is bound late, at run time.
    ''' CType then throws if the returned value is not a Byte().
    ''' </summary>
    Private Shared Function CallOlActionGetAttachement(ByVal pAttachment As Object, ByVal pAction As Action) As Byte()

        Dim attachementData As Byte() = {}
        SendMessageMT(
            Sub()

                Dim value = pAttachment.PropertyAccessor.GetProperty(PR_ATTACH_DATA_BIN)
                attachementData = CType(value, Byte())

            End Sub)

        Return attachementData

    End Function

    ''' <summary>
    ''' Returns the appointment's attachment collection, read on the add-in's context.
    ''' </summary>
    Private Shared Function CallGetAppointementItemAttachments(ByVal wOutlookAppointment As Microsoft.Office.Interop.Outlook.AppointmentItem) As Microsoft.Office.Interop.Outlook.Attachments

        Dim wAttachments As Microsoft.Office.Interop.Outlook.Attachments = Nothing

        SendMessageMT(
            Sub()

                wAttachments = wOutlookAppointment.Attachments

            End Sub)

        Return wAttachments

    End Function

    ''' <summary>
    ''' Uploads each attachment of one appointment that is not already stored for its action,
    ''' encoded as base64 in a Fichier carrying the action and customer numbers. The action must
    ''' already have its server NumAction, because both the stored-file lookup and the upload use
    ''' it.
    ''' </summary>
    Private Shared Sub SynchroActionFileToERP(ByVal serverName As String, ByVal wOutlookAppointment As Microsoft.Office.Interop.Outlook.AppointmentItem, ByVal wAction As Action)

        ' Synchronisation des fichiers joints vers Sage 100

        ' Récupérons les fichiers déja synchronisés vers SAGE 100

        Dim wResponseGetFichiers As ResponseGetFichiers = WebServicesErp.GetFichiers(serverName, wAction.NumAction)

        Dim wOlActionFichiers As String() = {}
        ' A Nothing response or an empty list leaves wOlActionFichiers empty, so every attachment
        ' is uploaded.
        If (Not wResponseGetFichiers Is Nothing) Then
            If (wResponseGetFichiers.Fichiers.Count > 0) Then
                wOlActionFichiers = wResponseGetFichiers.Fichiers.Select(Function(x As Fichier) x.Chem).ToArray()
            End If
        End If

        Dim wAttachments As Microsoft.Office.Interop.Outlook.Attachments = CallGetAppointementItemAttachments(wOutlookAppointment)

        ' An attachment is uploaded unless a stored path ends with its FileName: "report.pdf" is
        ' skipped when "…\report.pdf" is stored, but not when only "…\old_report.pdf" is.
        For Each item In wAttachments

            ' Si le fichier n'a pas encore été synchronisé alors on le synchronise
            If (Not wOlActionFichiers.Any(Function(x As String) x.EndsWith("\" & item.FileName))) Then

                ' For example, a 3-byte attachment becomes a 4-character base64 string.
                Dim wOlActionFichiersData As String = Convert.ToBase64String(CallOlActionGetAttachement(item, wAction))

                Dim wFichier As New Fichier()

                wFichier.NumAction = wAction.NumAction
                wFichier.NumClient = wAction.NumClient
                wFichier.Data = wOlActionFichiersData
                wFichier.Filename = item.FileName

                WebServicesErp.AddFichier(serverName, wFichier, wAction)

            End If

        Next
    End Sub


    ''' <summary>
    ''' Returns False when the actions, reports or notes fetch returns Nothing.
    ''' </summary>
    Private Shared Function SynchroActionsFromERP(ByVal serverName As String, ByVal pDateDebut As DateTime, pDateFin As DateTime) As Boolean

        ' Synchronisation des actions entre Sage 100 et Outlook
        Dim wResponseGetActions As ResponseGetActions = WebServicesErp.GetActions(serverName, pDateDebut, pDateFin)
        If (wResponseGetActions Is Nothing) Then
            Return False
        End If

        ' Reports (TXC) and action texts (COF) are fetched once for all these numbers together,
        ' then searched per action in CallOlActionUpdate.
        Dim wNumActions As String() = wResponseGetActions.Actions.Select(Function(a As Action) a.NumAction).ToArray()

        ' Récupérons les compte rendus
        Dim wComptesRendus As ResponseGetTextes = WebServicesErp.GetTextes(serverName, New TexteData() With {.Nacc = wNumActions, .Type = "TXC"})

        ' Récupérons les textes des actions
        Dim wActionTexte As ResponseGetTextes = WebServicesErp.GetTextes(serverName, New TexteData() With {.Nacc = wNumActions, .Type = "COF"})
        If (wComptesRendus Is Nothing OrElse wActionTexte Is Nothing) Then
            Return False
        End If

        If (wResponseGetActions IsNot Nothing AndAlso wResponseGetActions.Actions IsNot Nothing) Then

            ' Appointments are read once for the same range and shared by every CallOlActionUpdate
            ' call, so each match is searched among them and not in all of Outlook.
            Dim wOutlookAppointmentItems As Microsoft.Office.Interop.Outlook.AppointmentItem() = CallGetAppointementItems(pDateDebut, pDateFin)

            Dim wActionIndex As Integer = 0

            ' Mise à jour des actions
            For Each wAction In wResponseGetActions.Actions

                wActionIndex = wActionIndex + 1
                ReportProgress(SynchronizationStep.SalesInitiativesRetreiving, wActionIndex, wResponseGetActions.Actions.Count)

                CallOlActionUpdate(wAction, wOutlookAppointmentItems, wComptesRendus, wActionTexte)


                ' Pauses 100 ms after every 50th action, so 120 actions add two pauses, at the
                ' 50th and the 100th.
                If (wActionIndex Mod 50 = 0) Then
                    Thread.Sleep(100)
                End If

            Next

        End If

        Return True

    End Function

    ''' <summary>
    ''' Pulls the server's tasks for the range into Outlook, using a request built from the task
    ''' APPL, NDOS and user settings. It returns False only when the calendar request returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function SynchroCalendrierFromERP(ByVal serverName As String, ByVal pDateDebut As DateTime, pDateFin As DateTime) As Boolean

        ' Synchronisation du calendrier  Sage 100
        Dim wTachesAppl As String = SettingsManager.GetInstance().TachesAPPL
        Dim wTachesNdos As String = SettingsManager.GetInstance().TachesNDOS
        Dim wUser As String = SettingsManager.GetInstance().User

        Dim wGetCalendrier As New GetCalendrier
        wGetCalendrier.APPL = wTachesAppl
        wGetCalendrier.NDOS = wTachesNdos
        wGetCalendrier.User = wUser
        ' Only the day part is sent, as yyyyMMdd, while the Outlook side is filtered on full
        ' DateTime values.
        wGetCalendrier.DateDebut = pDateDebut.ToString("yyyyMMdd")
        wGetCalendrier.DateFin = pDateFin.ToString("yyyyMMdd")

        Dim wResponseGetCalendrier As ResponseGetCalendrier = WebServicesErp.GetCalendrier(serverName, wGetCalendrier)
        If (wResponseGetCalendrier Is Nothing) Then
            Return False
        End If

        If (wResponseGetCalendrier IsNot Nothing AndAlso wResponseGetCalendrier.Taches IsNot Nothing) Then

            Dim wOutlookAppointmentItems As Microsoft.Office.Interop.Outlook.AppointmentItem() = CallGetTachesAppointementItems(pDateDebut, pDateFin)

            Dim wTacheIndex As Integer = 0
            For Each wTache In wResponseGetCalendrier.Taches
                wTacheIndex = wTacheIndex + 1
                ReportProgress(SynchronizationStep.TasksRetreiving, wTacheIndex, wResponseGetCalendrier.Taches.Count)
                CallOlTacheUpdate(wTache, wOutlookAppointmentItems)

                ' Pauses 100 ms after each task, so 200 tasks add at least 20 seconds to the run.
                Thread.Sleep(100)
            Next

        End If

        Return True

    End Function

    ''' <summary>
    ''' Pushes Outlook appointments in the range to the server. An appointment with no matching
    ''' server action is added with its report and attachments. A matched one that has a NumAction
    ''' and is not flagged as synchronised is updated with its report, note and attachments. If any
    ''' of the three fetches returns Nothing, it returns False before Outlook is touched.
    ''' </summary>
    Private Shared Function SynchroActionsToERP(ByVal serverName As String, ByVal pDateDebut As DateTime, pDateFin As DateTime) As Boolean

        ' Insertion/M.A.J des actions d'Outlook dans Sage 100
        Dim wResponseGetActions As ResponseGetActions = WebServicesErp.GetActions(serverName, pDateDebut, pDateFin)
        If (wResponseGetActions Is Nothing) Then
            Return False
        End If

        Dim wNumActions As String() = wResponseGetActions.Actions.Select(Function(a As Action) a.NumAction).ToArray()

        ' Récupérons les compte rendus (texte des actions)
        Dim wComptesRendus As ResponseGetTextes = WebServicesErp.GetTextes(serverName, New TexteData() With {.Nacc = wNumActions, .Type = "TXC"})
        If (wComptesRendus Is Nothing) Then
            Return False
        End If
        ' Récupérons les notes des actions
        Dim wNotes As ResponseGetTextes = WebServicesErp.GetTextes(serverName, New TexteData() With {.Nacc = wNumActions, .Type = "COF"})
        If (wNotes Is Nothing) Then
            Return False
        End If

        ' Récupérons les Appointement de la période
        Dim wOutlookAppointmentItems As Microsoft.Office.Interop.Outlook.AppointmentItem() = CallGetAppointementItems(pDateDebut, pDateFin)

        ' Synchonisation des actions
        Dim wActionIndex As Integer = 0

        ' The loop runs over Outlook appointments, not server actions, so server actions that have
        ' no appointment are left to SynchroActionsFromERP.
        For Each outlookAppointment In wOutlookAppointmentItems

            wActionIndex = wActionIndex + 1
            ReportProgress(SynchronizationStep.SalesInitiativesSynchronization, wActionIndex, wOutlookAppointmentItems.Count)

            Dim wAction As Action = CallOlActionFind(outlookAppointment, wResponseGetActions.Actions)

            If (wAction Is Nothing) Then

                ' L'Action n'existe pas dans SAGE 100, on l'ajoute
                Dim wAction2 As Action = CallOlActionToAction(outlookAppointment)
                Dim wResponseAddAction As ResponseAddAction = WebServicesErp.AddAction(serverName, wAction2)

                If (Not wResponseAddAction Is Nothing) Then

                    ' The server's number goes both onto the Outlook item and into wAction2, which
                    ' SynchroActionFileToERP uses to store the attachments under the new action.
                    Dim wNumAction As String = wResponseAddAction.Action.NumAction

                    ' Synchronisation du compte-rendu

                    Dim wCompteRendu As Texte = CallOlCompteRenduToCompteRendu(outlookAppointment, wNumAction)
                    If (Not wCompteRendu Is Nothing) Then

                        wCompteRendu.Type = "TXC"
                        WebServicesErp.AddCompteRendu(serverName, wCompteRendu)
                    End If

                    CallOlActionSetNumAction(outlookAppointment, wNumAction)

                    wAction2.NumAction = wNumAction
                    SynchroActionFileToERP(serverName, outlookAppointment, wAction2)

                End If

            Else
                ' Mis à jour de l'action dans SAGE 100

                Dim wAction2 As Action = CallOlActionToAction(outlookAppointment)
                Dim wNumAction As String = wAction2.NumAction

                ' Proceeds only when the converted appointment has a NumAction and EstSynchronisee
                ' is not set, so an appointment last written by CallOlActionUpdate is skipped.
                ' When UpdateAction returns Nothing, that appointment's texts and attachments are
                ' not sent either.
                If (Not (String.IsNullOrEmpty(wNumAction) OrElse wAction2.EstSynchronisee)) Then
                    ' Si l'action n'est pas synchronisée alors il faut la mettre à jour dans Sage 

                    If (Not WebServicesErp.UpdateAction(serverName, wAction2) Is Nothing) Then

                        ' Mise à jour ou création du texte de l'action (compte-rendu dans Outlook)

                        Dim wCompteRenduExisteDansERP As Boolean = Not IsNothing(wComptesRendus.Textes.SingleOrDefault(Function(a As Texte) a.NumeroAction = wAction2.NumAction))
                        ' Whether a report exists is decided from the list fetched before the
                        ' loop: an existing TXC text is updated and a missing one is added. Two
                        ' texts with the same number make SingleOrDefault throw, and nothing in
                        ' this method catches it.
                        Dim wCompteRendu As Texte = CallOlCompteRenduToCompteRendu(outlookAppointment, wNumAction)
                        If (Not wCompteRendu Is Nothing) Then
                            If wCompteRenduExisteDansERP Then
                                WebServicesErp.UpdateCompteRendu(serverName, wCompteRendu)
                            Else
                                WebServicesErp.AddCompteRendu(serverName, wCompteRendu)
                            End If
                        End If

                        Dim wNoteExisteDansERP As Boolean = Not IsNothing(wNotes.Textes.SingleOrDefault(Function(a As Texte) a.NumeroAction = wAction2.NumAction))
                        ' A note is sent only when Text holds more than whitespace. It goes
                        ' through the same Update/AddCompteRendu calls as reports, marked by the
                        ' COF type.
                        If (wAction2.Text IsNot Nothing AndAlso Not String.IsNullOrEmpty(wAction2.Text.Trim)) Then
                            Dim wNote As New Texte()
                            wNote.NumeroAction = wAction2.NumAction
                            wNote.Type = "COF" ' NOTE
                            wNote.Texte = wAction2.Text
                            If wNoteExisteDansERP Then
                                WebServicesErp.UpdateCompteRendu(serverName, wNote)
                            Else
                                WebServicesErp.AddCompteRendu(serverName, wNote)
                            End If
                        End If

                        SynchroActionFileToERP(serverName, outlookAppointment, wAction2)

                    End If
                End If

            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Adds to the server each Outlook contact that matches none of the fetched customers. Contacts
    ''' that already match are not updated from Outlook.
    ''' </summary>
    Private Shared Function SynchroClientsToERP(ByVal serverName As String) As Boolean

        ' Insertion des contacts Outlook dans Sage 100
        Dim wResponseGetClients As ResponseGetClients = WebServicesErp.GetClients(serverName)
        If (wResponseGetClients Is Nothing) Then
            Return False
        End If

        ' Récupère tout les contacts Outlook et s'il n'existe pas dans Sage 100 alors on le créé
        Dim wOutlookContacts As Microsoft.Office.Interop.Outlook.ContactItem() = CallGetContactItems()
        Dim wContactIndex As Integer = 0
        For Each wOutlookContact In wOutlookContacts

            wContactIndex = wContactIndex + 1
            ReportProgress(SynchronizationStep.CustomersSynchronization, wContactIndex, wOutlookContacts.Count)

            Dim wClient As Client = CallOlClientFind(wOutlookContact, wResponseGetClients.Clients)
            If (wClient Is Nothing) Then
                ' Le contact outlook  n'existe pas dans SAGE 100, on l'ajoute
                Dim wClient2 As Client = CallOlClientToClient(wOutlookContact)
                WebServicesErp.AddClient(serverName, wClient2)
            End If

        Next

        Return True

    End Function

    ''' <summary>
    ''' Writes every server customer into Outlook through CallOlClientUpdate. A Nothing response
    ''' makes it return without doing anything, and callers cannot see that this happened.
    ''' </summary>
    Private Shared Sub SynchroClientsFromERP(ByVal serverName As String)

        ' Synchonisation des clients
        Dim wResponseGetClients As ResponseGetClients = WebServicesErp.GetClients(serverName)
        If (Not wResponseGetClients Is Nothing) Then

            Dim wOutlookContacts As Microsoft.Office.Interop.Outlook.ContactItem() = CallGetContactItems()

            ' Mise à jour du client
            Dim wClientIndex As Integer = 0
            For Each wClient As Client In wResponseGetClients.Clients

                wClientIndex = wClientIndex + 1
                ReportProgress(SynchronizationStep.CustomersRetreiving, wClientIndex, wResponseGetClients.Clients.Count)

                CallOlClientUpdate(wClient, wOutlookContacts)

            Next


        End If

    End Sub

    ''' <summary>
    ''' Customers are pulled before contacts are pushed, so contacts created in the first step are
    ''' already in Outlook when the second step re-reads them and compares against a freshly fetched
    ''' customer list. The result reflects only the login; the outcome of SynchroClientsToERP is not
    ''' read.
    ''' </summary>
    Private Shared Function SynchroClients() As Boolean

        Dim loginOK As Boolean = LoginIfNotLogged()
        Dim wServeurUrl As String = ApplicationUtils.GetServeurUrl()

        If (loginOK) Then

            ' Synchronisation des Clients Sage 100 vers Outlook
            SynchroClientsFromERP(wServeurUrl)

            ' Synchronisation des contacts Outlook vers les clients SAGE 100 
            SynchroClientsToERP(wServeurUrl)

        End If

        Return loginOK

    End Function

    ''' <summary>
    ''' Returns the server's date and time, or Nothing when the login fails, the request returns
    ''' Nothing or the result has no ResultDateTime.
    ''' </summary>
    Private Shared Function GetDateServerTime() As DateTime?

        Dim loginOK As Boolean = Synchro.LoginIfNotLogged()
        Dim wServeurUrl As String = ApplicationUtils.GetServeurUrl()
        Dim result As DateTime?

        result = Nothing
        If loginOK Then

            Dim wGetDateServeurResult As ResponseGetDateTime = WebServicesErp.GetDateTime(wServeurUrl)
            If (Not wGetDateServeurResult Is Nothing AndAlso Not wGetDateServeurResult.ResultDateTime Is Nothing) Then

                result = ConversionUtils.ConvertDateTime(wGetDateServeurResult.ResultDateTime.Date, wGetDateServeurResult.ResultDateTime.Time)

            End If
        End If

        Return result

    End Function


    ''' <summary>
    ''' Outlook changes are pushed before server changes are pulled, and the pull runs only if the
    ''' push returned True. False from either step is returned.
    ''' </summary>
    Private Shared Function SynchroActions(ByVal pDateDebut As DateTime, pDateFin As DateTime) As Boolean

        Dim loginOK As Boolean = Synchro.LoginIfNotLogged()

        Dim wServeurUrl As String = ApplicationUtils.GetServeurUrl()
        If (loginOK) Then

            ' Synchronisation des actions Outlook vers Sage 100 
            loginOK = SynchroActionsToERP(wServeurUrl, pDateDebut, pDateFin)

            ' Synchronisation des actions Sage 100 vers Outlook
            If (loginOK) Then
                loginOK = SynchroActionsFromERP(wServeurUrl, pDateDebut, pDateFin)
            End If

        End If

        Return loginOK


    End Function

    ''' <summary>
    ''' Stores the server's action codes in CachedDataManager. A Nothing response keeps the previous
    ''' codes and still returns True when logged in.
    ''' </summary>
    Private Shared Function SynchroActionCode() As Boolean

        Dim loginOK As Boolean = Synchro.LoginIfNotLogged()
        Dim wServeurUrl As String = ApplicationUtils.GetServeurUrl()

        If (loginOK) Then
            ' Récupération des codes action (synchro premier appel)
            Dim response As ResponseGetActionCodes = WebServicesErp.GetActionCodes(wServeurUrl)
            If (response IsNot Nothing) Then
                CachedDataManager.GetInstance().ActionsCodes = response.ActionCodes
            End If
        End If

        Return loginOK

    End Function

    ''' <summary>
    ''' Forces a new login on every call, then pulls tasks over a window centred on the local date:
    ''' 15 days either side for synch15Days, and 90 days either side for any other setting.
    ''' </summary>
    Private Shared Function SynchroCalendrier() As Boolean

        Dim loginOK As Boolean = Synchro.LoginIfNotLogged(True)
        Dim wServeurUrl As String = ApplicationUtils.GetServeurUrl()
        If (loginOK) Then

            Dim wSynchronizationRange As SynchronizationRange = SettingsManager.GetInstance().TachesSynchronizationRange

            Dim wDateDebut As DateTime = Nothing
            Dim wDateFin As DateTime = Nothing
            Dim wDateNow As DateTime = DateTime.Now

            ' For a run on day D, synch15Days gives D-15 at 00:00 to D+15 at 00:00, a 30-day span.
            If wSynchronizationRange = SynchronizationRange.synch15Days Then

                wDateDebut = wDateNow.Date
                wDateFin = wDateDebut.AddDays(15)
                wDateDebut = wDateDebut.AddDays(-15)

            Else
                wDateDebut = wDateNow.Date
                wDateFin = wDateDebut.AddDays(90)
                wDateDebut = wDateDebut.AddDays(-90)

            End If


            ' Synchronisation des taches Sage 100 vers Outlook
            loginOK = SynchroCalendrierFromERP(wServeurUrl, wDateDebut, wDateFin)
        End If

        Return loginOK

    End Function

    ''' <summary>
    ''' The actions range starts at the server's date, not the local one, and runs forward only: 15
    ''' days or 90 days. If no server date can be read, one forced login and one retry follow, and
    ''' the run fails when the retry reads none either. A
    ''' range setting other than the two known values leaves both dates at their default, and the
    ''' Outlook side is then not filtered by date.
    ''' </summary>
    Public Shared Function DoSynchroActions() As Boolean

        ' Clears the item log before anything runs. CallOlActionUpdate adds to it each action it
        ' fails to write, so after the run the log holds only this run's failures.
        LogItemsManager.GetInstance.ResetLog()

        ' Gestion de la plage de synchro en fria (15 jours ou 3 mois)

        Dim wDateServeur As DateTime? = GetDateServerTime()
        Dim wResult As Boolean = wDateServeur.HasValue

        ' wResult first takes the forced login's result, then also requires that the retry read a
        ' server date.
        If (Not wResult) Then
            wResult = Synchro.LoginIfNotLogged(True)
            wDateServeur = GetDateServerTime()
            wResult = wResult AndAlso wDateServeur.HasValue
        End If

        Dim wDateDebut As DateTime = Nothing
        Dim wDateFin As DateTime = Nothing

        If wDateServeur IsNot Nothing Then

            Dim wSynchronizationRange As SynchronizationRange = SettingsManager.GetInstance().SynchronizationRange

            If wSynchronizationRange = SynchronizationRange.synch15Days Then

                wDateDebut = wDateServeur.Value.Date
                wDateFin = wDateDebut.AddDays(15)

            ElseIf wSynchronizationRange = SynchronizationRange.synch3Months Then

                wDateDebut = wDateServeur.Value.Date
                wDateFin = wDateDebut.AddDays(90)

            End If
        End If

        ' Actions, customers and action codes run in this order, each only when everything before
        ' it succeeded; the first False stops the chain.
        If (wResult) Then
            wResult = SynchroActions(wDateDebut, wDateFin)
        End If

        If (wResult) Then
            wResult = SynchroClients()
        End If

        ' The entry is written only when all earlier steps succeeded, and wDateServeur must have a
        ' value here because wResult cannot be True without it. The time stored is the server time
        ' read at the start of this run, in the same LogManager from which CallOlActionUpdate and
        ' CallOlClientUpdate read the last synchronisation.
        If (wResult) Then
            wResult = SynchroActionCode()
            ' Mise à jour du log de synchronisation
            LogManager.GetInstance().Log(LogDataType.Synch, wResult, wDateServeur.Value, "", "")
        End If

        Return wResult

    End Function

    ''' <summary>
    ''' Runs the calendar synchronisation on its own, without the item-log reset, server-date retry
    ''' or Synch log entry of DoSynchroActions.
    ''' </summary>
    Public Shared Function DoSynchroCalendrier() As Boolean

        Return Synchro.SynchroCalendrier()

    End Function


End Class
