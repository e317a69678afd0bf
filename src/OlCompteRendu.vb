' Keeps a meeting report as three custom properties on an Outlook appointment: its text, its
' creation stamp and its modification stamp. Update copies a Texte record onto those properties
' and saves the appointment. ToCompteRendu goes the other way, splitting each stored DateTime into
' the separate date and time fields of a new Texte.
Imports Microsoft.Office.Interop.Outlook

Public Class OlCompteRendu

    Private _ActionItem As AppointmentItem = Nothing

    Public Sub New(appointmentItem As AppointmentItem)
        _ActionItem = appointmentItem
    End Sub

    Private Sub New()

    End Sub

    Property Texte() As String
        Get
            ' Reading creates the text property on the item when it is absent, but does not save
            ' the item.
            Return OutlookUtils.GetUserProperty(_ActionItem, "Eureka.CompteRenduTexte")
        End Get
        Set(value As String)
            OutlookUtils.SetUserProperty(_ActionItem, "Eureka.CompteRenduTexte", value)
        End Set
    End Property
    Property DateCreation() As Date
        Get
            ' An absent property reads as DateTime.MinValue instead of failing.
            Return OutlookUtils.GetDateTimeUserProperty(_ActionItem, "Eureka.CompteRenduDateCreation")
        End Get
        Set(value As Date)
            OutlookUtils.SetDateTimeUserProperty(_ActionItem, "Eureka.CompteRenduDateCreation", value)
        End Set
    End Property
    Property DateModification() As Date
        Get
            Return OutlookUtils.GetDateTimeUserProperty(_ActionItem, "Eureka.CompteRenduDateModification")
        End Get
        Set(value As Date)
            OutlookUtils.SetDateTimeUserProperty(_ActionItem, "Eureka.CompteRenduDateModification", value)
        End Set
    End Property

    ''' <summary>
    ''' A null record leaves the appointment untouched. Each date and time pair is merged into one
    ''' DateTime before it is stored. Save is what persists all three values; without it they would
    ''' stay only on the in-memory item.
    ''' </summary>
    Public Sub Update(ByVal compteRendu As Texte)
        If compteRendu IsNot Nothing Then
            Me.Texte = compteRendu.Texte
            Me.DateCreation = ConversionUtils.SecureConvertDateTime(compteRendu.DateCreation, compteRendu.HeureCreation)
            Me.DateModification = ConversionUtils.SecureConvertDateTime(compteRendu.DateModification, compteRendu.HeureModification)
            _ActionItem.Save()
        End If
    End Sub

    Public Shared Function ToCompteRendu(ByVal appointment As AppointmentItem, ByVal nacc As String) As Texte
        Dim cru As OlCompteRendu = New OlCompteRendu(appointment)
        ' Type is always TXC here, and nothing is saved.
        Dim compteRendu = New Texte() With {
            .NumeroAction = nacc,
            .Type = "TXC",
            .DateCreation = ConversionUtils.GetDateFromDateTime(cru.DateCreation),
            .HeureCreation = ConversionUtils.GetTimeFromDateTime(cru.DateCreation),
            .DateModification = ConversionUtils.GetDateFromDateTime(cru.DateModification),
            .HeureModification = ConversionUtils.GetTimeFromDateTime(cru.DateModification),
            .Texte = cru.Texte
            }
        Return compteRendu
    End Function

End Class
