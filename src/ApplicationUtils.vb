Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Shared helpers behind the ribbon buttons, the dialogs and the synchronisation.
''' </summary>
Public Class ApplicationUtils

    Public Shared Function GetServeurUrl() As String
        Dim settings As SettingsManager = SettingsManager.GetInstance()
        Return WebServicesErp.GetServerName(settings.Host, settings.Port)
    End Function

    ''' <summary>
    ''' The value given by the last login.
    ''' </summary>
    Public Shared Function GetPlanningInterneVisible() As Boolean
        Return WebServicesErp.GetPlanningInterneVisible()
    End Function

    ''' <summary>
    ''' Copies the features of the last login into the settings, and into the ribbon once Office has
    ''' created it. Mails are moved after saving only when the server names a folder for them.
    ''' </summary>
    Public Shared Sub RefreshFunctionalaties()
        Dim settings As SettingsManager = SettingsManager.GetInstance()
        settings.CRMVisible = WebServicesErp.GetCRMVisible()
        settings.ActionsCommercialesVisible = WebServicesErp.GetActionsCommercialesVisible()
        settings.PlanningInterneVisible = WebServicesErp.GetPlanningInterneVisible()
        settings.EmailsMoveAfterSaveInEurekaFolder = WebServicesErp.GetDossierCourriersEnregistres()
        settings.EmailsMoveAfterSaveInEureka = Not String.IsNullOrEmpty(settings.EmailsMoveAfterSaveInEurekaFolder)

        Dim ribbon As Ribbon = EurekaAddIn.RibbonInstance
        If ribbon IsNot Nothing Then
            ribbon.SetCRMVisible(settings.CRMVisible)
            ribbon.SetActionsCommercialesVisible(settings.ActionsCommercialesVisible)
            ribbon.SetPlanningInterneVisible(settings.PlanningInterneVisible)
            ribbon.Refresh()
        End If
    End Sub

    Public Shared Function ConvertToMailItem(item As Object) As Outlook.MailItem
        Return CType(item, Outlook.MailItem)
    End Function

    ''' <summary>
    ''' Sends the mail to the ERP, then its attachments and its .msg copy under the number the ERP
    ''' gave it. The mail is then marked as saved, moved into the saved-mail folder when the settings
    ''' ask for it, and opened when it was the only one saved and the settings ask for that too.
    ''' </summary>
    Public Shared Sub SaveEmail(mail As Outlook.MailItem, isSent As Boolean, [single] As Boolean)
        Dim settings As SettingsManager = SettingsManager.GetInstance()
        Dim serverUrl As String = GetServeurUrl()
        Dim olMail As New OlEmail(mail)

        Dim response As ResponseAddEmail = WebServicesErp.AddMail(serverUrl, olMail.ToEmail(isSent))
        If response Is Nothing OrElse Not "true".Equals(response.Success) OrElse response.Result Is Nothing Then
            Dim msg As String = Messages.txtErrEngistrerEmail
            If response IsNot Nothing AndAlso Not String.IsNullOrEmpty(response.ResponseError) Then
                msg = msg & vbCrLf & response.ResponseError
            End If
            MessageBox.Show(msg, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If

        For Each mailData As UpdateMailData In olMail.ToEmailData(response.Result.Incd)
            WebServicesErp.UpdateMailData(serverUrl, mailData)
        Next

        olMail.MarkAsSaved()

        If settings.EmailsMoveAfterSaveInEureka Then
            Try
                Dim inbox As Outlook.MAPIFolder = Globals.EurekaAddIn.Application.GetNamespace("MAPI").GetDefaultFolder(Outlook.OlDefaultFolders.olFolderInbox)
                olMail.MoveInSavedEmailFolder(inbox)
            Catch ex As Exception
                MessageBox.Show(Messages.txtErrDeplacementEmail & vbCrLf & ex.Message, Messages.txtApplicationName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        If [single] AndAlso settings.EmailsOpenAfterSaveInEureka Then
            mail.Display(False)
        End If
    End Sub

    ''' <summary>
    ''' Opens a new appointment of the internal planning, in the planning folder.
    ''' </summary>
    Public Shared Sub NewTask()
        Dim tache As New OlTache(Nothing)
        tache.MoveToEurekaFolder()
        tache.GetAppointmentItem().Display(False)
    End Sub

    ''' <summary>
    ''' Opens the planning appointment with that order number; nothing opens when none has it.
    ''' </summary>
    Public Shared Sub EditTask(numeroOrdre As String)
        Dim appointment As Outlook.AppointmentItem = OutlookUtils.FindAppointment(New Tache With {.NumeroOrdre = numeroOrdre}, Nothing)
        If appointment IsNot Nothing Then
            appointment.Display(False)
        End If
    End Sub

End Class
