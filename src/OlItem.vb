' Maps Outlook appointments to the add-in's Action records, and contacts to its Client records, in
' both directions. OlAction and OlClient each wrap one item. Most of their properties read and
' write named user properties through OutlookUtils; the rest map to built-in item fields. Update
' copies a record into the item and saves it. ToAction and ToClient read an item back into a new
' record, turn dates into ConversionUtils date and HHmmss time strings, then save the item. Find
' matches actions to items by trimmed NumAction, and clients by trimmed full name.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Outlook

Public Class OlAction
    ''' <summary>
    ''' The wrapped appointment; MoveToEurekaFolder reassigns it to the moved item, so all later
    ''' reads and writes go to that item.
    ''' </summary>
    Private _ActionItem As AppointmentItem = Nothing

    ''' <summary>
    ''' Each string property like this one passes straight through to a named user property on the
    ''' item, and the value persists only once the item is saved.
    ''' </summary>
    Public Property NumAction() As String
        Get
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.NACC")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.NACC", value)
        End Set
    End Property

    Public Property CodeRepresentant() As String
        Get
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.CodeRepresentant")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.CodeRepresentant", value)
        End Set
    End Property

    Public Property CodeAction() As String
        Get
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.CodeAction")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.CodeAction", value)
        End Set
    End Property

    Public Property NumClient() As String
        Get
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.NumClient")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.NumClient", value)
        End Set
    End Property

    Public Property NomClient() As String
        Get
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.NomClient")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.NomClient", value)
        End Set
    End Property

    ''' <summary>
    ''' UTIC is an alias for CodeRepresentant and uses the same user property, so setting either one
    ''' overwrites the other.
    ''' </summary>
    Public Property UTIC() As String
        Get
            Return CodeRepresentant
        End Get
        Set(ByVal value As String)
            CodeRepresentant = value
        End Set
    End Property

    Public Property IdentifiantUnique() As String
        Get
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.GUID")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.GUID", value)
        End Set
    End Property

    Public Property Entp() As String
        Get
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.ENTP")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.ENTP", value)
        End Set
    End Property

    Public Property DateDebut() As DateTime
        Get
            Return _ActionItem.Start
        End Get
        Set(ByVal value As DateTime)
            _ActionItem.Start = value
        End Set
    End Property

    Public Property DateFin() As DateTime
        Get
            Return _ActionItem.End
        End Get
        Set(ByVal value As DateTime)
            _ActionItem.End = value
        End Set
    End Property

    Public Property Text() As String
        Get
            Return _ActionItem.Body
        End Get
        Set(ByVal value As String)
            _ActionItem.Body = value
        End Set
    End Property

    ''' <summary>
    ''' Stored through the OutlookUtils date-time helpers; ToAction splits it back into date and
    ''' time strings, where MinValue becomes "0".
    ''' </summary>
    Public Property DateModification() As DateTime
        Get
            Return OutlookUtils.GetDateTimeUserProperty(_ActionItem, "Eureka.RdvDateModification")
        End Get
        Set(ByVal value As DateTime)
            OutlookUtils.SetDateTimeUserProperty(_ActionItem, "Eureka.RdvDateModification", value)
        End Set
    End Property

    ''' <summary>
    ''' Stored as the text of a Boolean; a missing or unparsable value reads as False, because
    ''' TryParse leaves rslt False when it fails.
    ''' </summary>
    Public Property EstSynchronisee() As Boolean
        Get
            Dim val = OutlookUtils.GetUserProperty(_ActionItem, "Eureka.RdvSynchronise")
            Dim rslt = False
            Boolean.TryParse(val, rslt)
            Return rslt
        End Get
        Set(ByVal value As Boolean)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.RdvSynchronise", value.ToString)
        End Set
    End Property

    Public ReadOnly Property ObjetRelance() As String
        Get
            Return _ActionItem.Subject
        End Get
    End Property

    ''' <summary>
    ''' A Nothing argument creates a new appointment through the application instead of wrapping an
    ''' existing one.
    ''' </summary>
    Public Sub New(appointmentItem As AppointmentItem)
        If appointmentItem Is Nothing Then
            Dim app = Globals.EurekaAddIn.Application
            _ActionItem = CType(app.CreateItem(OlItemType.olAppointmentItem), AppointmentItem)
        Else
            _ActionItem = appointmentItem
        End If
    End Sub

    Private Sub New()
    End Sub

    Public Sub MoveToEurekaFolder()
        Try
            ' Move returns the moved item, so the field is reassigned before saving; errors are
            ' discarded, and if Move itself fails the field keeps the original item.
            _ActionItem = _ActionItem.Move(OutlookUtils.GetAppointementFolder(OlFolders.AppointmentFolder))
            _ActionItem.Save()
        Catch
            '' do nothing
        End Try
    End Sub

    ''' <summary>
    ''' Start and end go through ConvertDateTime, which throws on a malformed date of eight
    ''' characters. An end date shorter than eight characters reuses the start date with HeureFin,
    ''' so a same-day action needs only an end time.
    ''' </summary>
    Public Sub Update(action As Action)
        _ActionItem.Categories = OlCategory.AppointmentCategory
        _ActionItem.Start = ConversionUtils.ConvertDateTime(action.DateDebut, action.HeureDebut)
        If action.DateFin.Length >= 8 Then
            _ActionItem.End = ConversionUtils.ConvertDateTime(action.DateFin, action.HeureFin)
        Else
            _ActionItem.End = ConversionUtils.ConvertDateTime(action.DateDebut, action.HeureFin)
        End If
        ' SecureConvertDateTime is used here, so a missing modification date or time stores
        ' MinValue instead of failing the length checks.
        DateModification = ConversionUtils.SecureConvertDateTime(action.DateModification, action.HeureModification)
        _ActionItem.Subject = action.ObjetRelance
        NumAction = action.NumAction
        CodeRepresentant = action.CodeRepresentant
        CodeAction = action.CodeAction
        NumClient = action.NumClient
        ' Writes the same user property as CodeRepresentant two lines up, so action.UTIC is what
        ' remains when the two differ.
        UTIC = action.UTIC
        IdentifiantUnique = action.IdentifiantUnique
        Entp = action.Entp
        Text = action.Text
        ' Reminders are switched off on every update, before the single save that persists all the
        ' changes above.
        _ActionItem.ReminderSet = False
        _ActionItem.Save()
    End Sub

    ''' <summary>
    ''' Wraps the same appointment in OlCompteRendu and passes the report to its Update.
    ''' </summary>
    Public Sub UpdateCompteRendu(compteRendu As Texte)
        Dim olCompteRendu = New OlCompteRendu(GetAppointmentItem())
        olCompteRendu.Update(compteRendu)
    End Sub

    Public Function GetAppointmentItem() As AppointmentItem
        Return _ActionItem
    End Function

    ''' <summary>
    ''' Friend access keeps this save within the assembly; ToAction calls it.
    ''' </summary>
    Friend Sub Save()
        _ActionItem.Save()
    End Sub

    Public Shared Function Exists(item As AppointmentItem, actions As Action()) As Boolean
        Return Find(item, actions) IsNot Nothing
    End Function

    ''' <summary>
    ''' Compares NumAction values with trailing spaces trimmed on both sides; the first match wins,
    ''' and Nothing means no action matched.
    ''' </summary>
    Public Shared Function Find(item As AppointmentItem, actions As Action()) As Action
        Dim rslt As Action = Nothing

        For Each current As Action In actions
            If current.NumAction.TrimEnd() = (New OlAction(item)).NumAction.TrimEnd() Then
                rslt = current
                Exit For
            End If
        Next

        Return rslt
    End Function

    ''' <summary>
    ''' Adds the marker text property, also added to the folder fields, only when it is absent, so
    ''' calling this again changes nothing; IsEurekaAction tests only for its presence, never its
    ''' value.
    ''' </summary>
    Public Shared Sub MakeEurekaAction(item As AppointmentItem)
        If item.UserProperties("Eureka.Rendez vous") Is Nothing Then
            item.UserProperties.Add("Eureka.Rendez vous", OlUserPropertyType.olText, True, 1)
        End If
    End Sub

    Public Shared Function IsEurekaAction(item As AppointmentItem) As Boolean
        Return item.UserProperties("Eureka.Rendez vous") IsNot Nothing
    End Function

    ''' <summary>
    ''' DREL and DateDebut both take the start date, and MinValue dates become "0" through the
    ''' ConversionUtils getters.
    ''' </summary>
    Public Shared Function ToAction(appointment As AppointmentItem) As Action
        Dim olAppointment = New OlAction(appointment)

        Dim pAction = New Action()
        pAction.NumAction = olAppointment.NumAction
        pAction.NumClient = olAppointment.NumClient
        pAction.CodeRepresentant = olAppointment.CodeRepresentant
        pAction.ObjetRelance = olAppointment.ObjetRelance
        pAction.CodeAction = olAppointment.CodeAction
        pAction.DREL = ConversionUtils.GetDateFromDateTime(olAppointment.DateDebut)
        pAction.DateDebut = ConversionUtils.GetDateFromDateTime(olAppointment.DateDebut)
        pAction.DateFin = ConversionUtils.GetDateFromDateTime(olAppointment.DateFin)
        pAction.HeureDebut = ConversionUtils.GetTimeFromDateTime(olAppointment.DateDebut)
        pAction.HeureFin = ConversionUtils.GetTimeFromDateTime(olAppointment.DateFin)
        pAction.UTIC = olAppointment.UTIC
        pAction.Text = olAppointment.Text
        pAction.IdentifiantUnique = olAppointment.IdentifiantUnique
        pAction.EstSynchronisee = olAppointment.EstSynchronisee
        pAction.HeureModification = ConversionUtils.GetTimeFromDateTime(olAppointment.DateModification)
        pAction.DateModification = ConversionUtils.GetDateFromDateTime(olAppointment.DateModification)
        pAction.Entp = olAppointment.Entp
        ' A failed save is ignored, and the record is still returned.
        Try
            olAppointment.Save()
        Catch
            '' do nothing
        End Try

        Return pAction

    End Function
End Class


Public Class OlClient
    ''' <summary>
    ''' The wrapped contact; unlike OlAction, a newly created contact is moved into the contact
    ''' folder inside the constructor.
    ''' </summary>
    Private _ContactItem As ContactItem = Nothing

    Public Property NumClient() As String
        Get
            Return OutlookUtils.GetUserProperty(_ContactItem, "Eureka.NumClient")
        End Get
        Set(ByVal value As String)
            OutlookUtils.SetUserProperty(_ContactItem, "Eureka.NumClient", value)
        End Set
    End Property

    Public Property RSSC() As String
        Get
            Return _ContactItem.FullName
        End Get
        Set(ByVal value As String)
            _ContactItem.FullName = value
        End Set
    End Property

    Public Property Adresse1() As String
        Get
            Return _ContactItem.BusinessAddressStreet
        End Get
        Set(ByVal value As String)
            _ContactItem.BusinessAddressStreet = value
        End Set
    End Property

    Public Property Adresse2() As String
        Get
            Return [String].Empty
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Public Property CodePostale() As String
        Get
            Return _ContactItem.BusinessAddressPostalCode
        End Get
        Set(ByVal value As String)
            _ContactItem.BusinessAddressPostalCode = value
        End Set
    End Property

    Public Property Ville() As String
        Get
            Return _ContactItem.BusinessAddressCity
        End Get
        Set(ByVal value As String)
            _ContactItem.BusinessAddressCity = value
        End Set
    End Property

    Public Property Email() As String
        Get
            Return _ContactItem.Email1Address
        End Get
        Set(ByVal value As String)
            _ContactItem.Email1Address = value
        End Set
    End Property

    Public Property Telephone() As String
        Get
            Return _ContactItem.BusinessTelephoneNumber
        End Get
        Set(ByVal value As String)
            _ContactItem.BusinessTelephoneNumber = value
        End Set
    End Property

    Public Property DateModification() As DateTime
        Get
            Return OutlookUtils.GetDateTimeUserProperty(_ContactItem, "Eureka.ClientDateModification")
        End Get
        Set(ByVal value As DateTime)
            OutlookUtils.SetContactDateTimeUserProperty(_ContactItem, "Eureka.ClientDateModification", value)
        End Set
    End Property

    ''' <summary>
    ''' A value starting with '.' gets a leading zero, so ".5" is stored as "0.5"; a Nothing value
    ''' throws on StartsWith.
    ''' </summary>
    Public Property Encours() As String
        Get
            Return OutlookUtils.GetUserProperty(_ContactItem, "Eureka.Encours")
        End Get
        Set(ByVal value As String)
            If value.StartsWith(".") Then
                value = "0" & value
            End If
            OutlookUtils.SetUserProperty(_ContactItem, "Eureka.Encours", value)
        End Set
    End Property

    Public Sub New(contactItem As ContactItem)
        If contactItem Is Nothing Then
            Dim app = Globals.EurekaAddIn.Application
            _ContactItem = CType(app.CreateItem(OlItemType.olContactItem), ContactItem)
            ' Move returns the moved contact, which then becomes the wrapped item, so later writes
            ' and the save in Update reach the folder copy.
            _ContactItem = _ContactItem.Move(OutlookUtils.GetContactFolder(OlFolders.ContactFolder))

        Else
            _ContactItem = contactItem
        End If
    End Sub

    Private Sub New()
    End Sub

    Public Sub Update(client As Client)
        NumClient = client.NumClient
        RSSC = client.RSSC
        Adresse1 = client.Adresse1
        Adresse2 = client.Adresse2
        CodePostale = client.CodePostale
        Ville = client.Ville
        Email = client.Email
        Telephone = client.Telephone
        Encours = client.Encours
        ' SecureConvertDateTime is used, so a client without both a modification date and time
        ' stores MinValue.
        DateModification = ConversionUtils.SecureConvertDateTime(client.DateModification, client.HeureModification)
        _ContactItem.Save()
    End Sub

    Public Function GetContactItem() As ContactItem
        Return _ContactItem
    End Function

    ''' <summary>
    ''' Clients are matched by comparing RSSC with the contact's full name, trailing spaces trimmed,
    ''' not by NumClient; the first match wins.
    ''' </summary>
    Public Shared Function Find(item As ContactItem, clients As Client()) As Client
        Dim rslt As Client = Nothing

        For Each current As Client In clients
            If current.RSSC.TrimEnd = item.FullName.TrimEnd Then
                rslt = current
                Exit For
            End If
        Next

        Return rslt
    End Function

    ''' <summary>
    ''' Builds the record field by field and saves the contact before returning; the modification
    ''' time and date come through the ConversionUtils getters, which turn MinValue into "0".
    ''' </summary>
    Public Shared Function ToClient(contactItem As ContactItem) As Client
        Dim olContact = New OlClient(contactItem)
        Dim pClient = New Client()
        pClient.NumClient = olContact.NumClient
        pClient.RSSC = olContact.RSSC
        pClient.Adresse1 = olContact.Adresse1
        pClient.Adresse2 = olContact.Adresse2
        pClient.CodePostale = olContact.CodePostale
        pClient.Ville = olContact.Ville
        pClient.Email = olContact.Email
        pClient.Telephone = olContact.Telephone
        pClient.HeureModification = ConversionUtils.GetTimeFromDateTime(olContact.DateModification)
        pClient.DateModification = ConversionUtils.GetDateFromDateTime(olContact.DateModification)
        contactItem.Save()
        Return pClient
    End Function
End Class
