Imports Outlook = Microsoft.Office.Interop.Outlook

''' <summary>
''' Wraps an appointment of the internal planning. The task fields live in the "Eureka.Tache*" user
''' properties on the item.
''' </summary>
Public Class OlTache
    Private _TacheItem As Outlook.AppointmentItem = Nothing

    Public ReadOnly Property NumeroOrdre() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheNumeroOrdre)
        End Get
    End Property

    Public ReadOnly Property Matricule() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheMatricule)
        End Get
    End Property

    Public ReadOnly Property NumeroOperation() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheNumeroOperation)
        End Get
    End Property

    Public ReadOnly Property Operation() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheOperation)
        End Get
    End Property

    Public ReadOnly Property Affaire() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheAffaire)
        End Get
    End Property

    Public ReadOnly Property Libelle() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheTache)
        End Get
    End Property

    Public ReadOnly Property Client() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheClient)
        End Get
    End Property

    Public ReadOnly Property AFacturer() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheAFacturer)
        End Get
    End Property

    Public ReadOnly Property Commentaire() As String
        Get
            Return OutlookUtils.GetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheCommentaire)
        End Get
    End Property

    Public Sub New(appointmentItem As Outlook.AppointmentItem)
        ' With no item, a new appointment is created. It only reaches the planning folder through
        ' MoveToEurekaFolder.
        If appointmentItem Is Nothing Then
            _TacheItem = CType(Globals.EurekaAddIn.Application.CreateItem(Outlook.OlItemType.olAppointmentItem), Outlook.AppointmentItem)
        Else
            _TacheItem = appointmentItem
        End If
    End Sub

    Public Function GetAppointmentItem() As Outlook.AppointmentItem
        Return _TacheItem
    End Function

    Public Sub MoveToEurekaFolder()
        Try
            _TacheItem = _TacheItem.Move(OutlookUtils.GetAppointementFolder(OlFolders.TachesFolder))
            _TacheItem.Save()
        Catch
            '' do nothing
        End Try
    End Sub

    Public Sub Update(tache As Tache)
        ' The message class makes TacheForm replace the appointment page.
        _TacheItem.MessageClass = "IPM.Appointment.Eureka"
        _TacheItem.Categories = OlCategory.AppointmentCategory
        ' Start is set before End, because changing Start moves End to keep the duration.
        _TacheItem.Start = ConversionUtils.ConvertDateTime(tache.DateDebut, tache.HeureDebut)
        _TacheItem.End = ConversionUtils.ConvertDateTime(tache.DateDebut, tache.HeureFin)
        _TacheItem.Subject = tache.Libelle
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheNumeroOrdre, tache.NumeroOrdre)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheMatricule, tache.Matricule)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheDateDebut, tache.DateDebut)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheNumeroOperation, tache.NumeroOperation)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheOperation, tache.Operation)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheNumeroAffaire, tache.NumeroAffaire)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheAffaire, tache.Affaire)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheNumeroTache, tache.NumeroTache)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheTache, tache.Libelle)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheClient, tache.Client)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheHeureDebut, tache.HeureDebut)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheHeureFin, tache.HeureFin)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheLieu, tache.Lieu)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheFait, tache.Fait)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheAFacturer, tache.AFacturer)
        OutlookUtils.SetUserProperty(_TacheItem, UserProperties.cStrEurekaTacheCommentaire, tache.Commentaire)
        ' Planning appointments never carry a reminder.
        _TacheItem.ReminderSet = False
        _TacheItem.Save()
    End Sub

    ''' <summary>
    ''' True for an appointment that carries a task number; any other item gives False.
    ''' </summary>
    Public Shared Function IsEurekaTache(item As Object) As Boolean
        Dim appointment As Outlook.AppointmentItem = TryCast(item, Outlook.AppointmentItem)
        Return appointment IsNot Nothing AndAlso appointment.UserProperties(UserProperties.cStrEurekaTacheNumeroOrdre) IsNot Nothing
    End Function

End Class
